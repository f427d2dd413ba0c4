// AnswerControlWPF: the answer tile of a configurator question: the answer's image, its text and price,
// and its marketing text beside them. Built in code, without markup.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    public partial class AnswerControlWPF : BaseAnswerControlWPF
    {
        /// <summary>The file of the cursor shown over an answer whose drawing can be previewed.</summary>
        public const string ZoomCursorFilename = "zoom.cur";

        /// <summary>
        /// Raised only through the relay in AnswerControlWPF.Hover.cs, when the hover reports a
        /// cloned quote.
        /// </summary>
        public event QuoteClonedEventHandler QuoteCloned;

        /// <summary>
        /// The constructor creates every one of these layout parts, so none is null once
        /// construction finishes.
        /// </summary>
        public Grid Grid_1 { get; private set; }
        public Border brdImage { get; private set; }
        public Border brdAnswerText { get; private set; }
        public Border brdAnswerPrice { get; private set; }
        public Border brdMarketingText { get; private set; }
        public Grid grdMarketingText { get; private set; }

        /// <summary>
        /// These inner controls are fixed for the tile's lifetime. Later setters and methods change
        /// only their text, source, size and visibility.
        /// </summary>
        private readonly Image imgAnswer = new Image { Stretch = Stretch.Uniform };
        private readonly TextBlock tbUnitDescriptor = new TextBlock { Visibility = Visibility.Collapsed };
        private readonly TextBlock tbAnswerText = new TextBlock { TextWrapping = TextWrapping.Wrap };
        private readonly TextBlock tbAnswerPrice = new TextBlock();
        private readonly TextBlock tbMarketingText = new TextBlock { TextWrapping = TextWrapping.Wrap };
        /// <summary>
        /// The constructor arguments are kept unchanged so that Clone can rebuild an equal tile and
        /// CreateHover can pass the same context to the hover.
        /// </summary>
        private readonly CombinedProductSelectionAndDECConfiguration _configInfo;
        private readonly bool _displayHover;
        private readonly bool _inStepConfigurator;
        private readonly AnswerPredictionParameters _answerPredictionParams;
        private readonly ZALDETIA.CommonLibrary.Quotation.clsQuotation _clonedQuote;
        private readonly NumericDisplayParameters _numericDisplayParameters;
        private readonly List<QuestionSectionInformation> _questionSections;
        private AnswerTag _answerTag;
        private bool _selected;
        private string _priceText;

        /// <summary>
        /// Builds the visual tree in code. Column 0 stacks the picture (with the unit descriptor
        /// above it), the answer text and the price, and the marketing text border spans columns 1
        /// and 2. The hover is attached last, and only when displayHover is true.
        /// </summary>
        public AnswerControlWPF(CombinedProductSelectionAndDECConfiguration configInfo, bool displayHover, bool inStepConfigurator,
            AnswerPredictionParameters answerPredictionParams, ZALDETIA.CommonLibrary.Quotation.clsQuotation clonedQuote,
            NumericDisplayParameters numericDisplayParameters, List<QuestionSectionInformation> questionSections)
        {
            _configInfo = configInfo;
            _displayHover = displayHover;
            _inStepConfigurator = inStepConfigurator;
            _answerPredictionParams = answerPredictionParams;
            _clonedQuote = clonedQuote;
            _numericDisplayParameters = numericDisplayParameters;
            _questionSections = questionSections;

            Grid_1 = new Grid();
            Grid_1.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            Grid_1.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            // The star column takes whatever width the two auto columns leave, and the marketing
            // text spans it.
            Grid_1.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });

            StackPanel imagePanel = new StackPanel();
            imagePanel.Children.Add(tbUnitDescriptor);
            imagePanel.Children.Add(imgAnswer);
            brdImage = new Border { Child = imagePanel };
            brdAnswerText = new Border { Child = tbAnswerText };
            brdAnswerPrice = new Border { Child = tbAnswerPrice };
            StackPanel textPanel = new StackPanel();
            textPanel.Children.Add(brdImage);
            textPanel.Children.Add(brdAnswerText);
            textPanel.Children.Add(brdAnswerPrice);
            // No column is set on this stack, so it sits in column 0.
            Grid_1.Children.Add(textPanel);

            grdMarketingText = new Grid();
            grdMarketingText.Children.Add(tbMarketingText);
            // Starts collapsed. The AnswerTag setter shows it once the answer has marketing text.
            brdMarketingText = new Border { Child = grdMarketingText, Visibility = Visibility.Collapsed };
            Grid.SetColumn(brdMarketingText, 1);
            Grid.SetColumnSpan(brdMarketingText, 2);
            Grid_1.Children.Add(brdMarketingText);

            // The outer border always has thickness 1, with a transparent brush. Selected swaps
            // only the brush, so the tile keeps its size when it is selected.
            Content = new Border { Child = Grid_1, BorderThickness = new Thickness(1), BorderBrush = Brushes.Transparent };

            if (_displayHover)
            {
                AttachHover();
            }
        }

        /// <summary>Shows the answer's hover (AnswerControlWPF.Hover.cs) as the tile's tool tip.</summary>
        partial void AttachHover();

        /// <summary>The question this tile answers.</summary>
        public QuestionInformation Question { get; set; }

        /// <summary>
        /// Setting the tag refreshes the answer text and marketing text. A null tag clears both and
        /// hides the marketing column.
        /// </summary>
        public override AnswerTag AnswerTag
        {
            get { return _answerTag; }
            set
            {
                _answerTag = value;
                tbAnswerText.Text = value != null ? value.AnswerText : string.Empty;
                List<string> marketingText = value != null ? value.MarketingTextRespectingOverrides : new List<string>();
                // Joins the lines with Environment.NewLine, so ["Oak", "Matt"] shows as two lines.
                tbMarketingText.Text = string.Join(System.Environment.NewLine, marketingText);
                // Uses Any(), so the border is shown for any non-empty list, even one holding a
                // single empty string.
                brdMarketingText.Visibility = marketingText.Any() ? Visibility.Visible : Visibility.Collapsed;
            }
        }

        public override string AnswerPriceText
        {
            get { return _priceText; }
            set
            {
                _priceText = value;
                // The getter returns the value as it was set, null included. Only the displayed
                // text turns null into empty.
                tbAnswerPrice.Text = value ?? string.Empty;
            }
        }

        public override bool Selected
        {
            get { return _selected; }
            set
            {
                // When selected, the outer border takes the system highlight brush; otherwise it
                // goes back to transparent.
                _selected = value;
                ((Border)Content).BorderBrush = value ? SystemColors.HighlightBrush : Brushes.Transparent;
            }
        }

        public override void SetImage(BitmapImage NewImage, bool ForInfoLinkImage)
        {
            // Info-link images are ignored here. A null NewImage clears the picture, which then
            // makes the hover's no-image flag true.
            if (!ForInfoLinkImage)
            {
                imgAnswer.Source = NewImage;
            }
        }

        /// <summary>Sizes the tile's picture; the marketing text column is shown only for answers that have some.</summary>
        public void SetOverallSize(int imageSize, bool hasMarketingText)
        {
            // The picture is square at imageSize, and the text and price get the same width so
            // they wrap under it. For example, 120 gives a 120×120 picture with 120-wide text.
            imgAnswer.Width = imageSize;
            imgAnswer.Height = imageSize;
            brdAnswerText.Width = imageSize;
            brdAnswerPrice.Width = imageSize;
            // This only ever collapses the column. Passing true leaves whatever visibility
            // AnswerTag set, so it cannot show the column for an answer without marketing text.
            if (!hasMarketingText)
            {
                brdMarketingText.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>A short text above the picture naming the unit the answer is for (a differs breakout).</summary>
        public void SetUnitDescriptor(string descriptor)
        {
            tbUnitDescriptor.Text = descriptor;
            tbUnitDescriptor.Visibility = string.IsNullOrEmpty(descriptor) ? Visibility.Collapsed : Visibility.Visible;
        }

        public void ApplyDictionaryStyles(Collection<ResourceDictionary> mergedDictionary)
        {
            // A null collection means there is nothing to merge.
            if (mergedDictionary == null)
            {
                return;
            }
            foreach (ResourceDictionary dictionary in mergedDictionary)
            {
                // The Contains check keeps repeated calls with the same dictionaries from adding
                // them twice.
                if (!Resources.MergedDictionaries.Contains(dictionary))
                {
                    Resources.MergedDictionaries.Add(dictionary);
                }
            }
        }

        public void ApplyDictionaryStylesForUnitSelectionAnswer(Collection<ResourceDictionary> mergedDictionary)
        {
            // Unit selection answers are merged exactly as ordinary answers are.
            ApplyDictionaryStyles(mergedDictionary);
        }

        /// <summary>A new tile for the same answer and question, with the same picture and price.</summary>
        public AnswerControlWPF Clone()
        {
            // Passes the same constructor arguments, so the clone gets a hover exactly when the
            // original has one.
            AnswerControlWPF clone = new AnswerControlWPF(_configInfo, _displayHover, _inStepConfigurator, _answerPredictionParams, _clonedQuote, _numericDisplayParameters, _questionSections);
            clone.Question = Question;
            // The tag is set through the property so the clone's answer text, marketing text and
            // marketing visibility are rebuilt.
            clone.AnswerTag = AnswerTag;
            clone.AnswerPriceText = AnswerPriceText;
            clone.PriceDifferenceType = PriceDifferenceType;
            // The source is assigned directly, bypassing SetImage and its info-link check.
            clone.imgAnswer.Source = imgAnswer.Source;
            clone.Cursor = Cursor;
            // Selected, the unit descriptor, SetOverallSize's sizes and merged dictionaries are
            // not copied, so the clone starts unselected with no descriptor.
            return clone;
        }
    }
}
