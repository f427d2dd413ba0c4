using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using WeltaRia.Data;

namespace WeltaRia.UI
{
    /// <summary>
    /// Interaction logic for ProductTreeImage.xaml
    /// </summary>
    public partial class ProductTreeImage : UserControl
    {
        public event RoutedEventHandler ImageSelected;
        public event RoutedEventHandler PartsSelected;

        public delegate void NumberWideButtonSelected(ProductTreeImage Source, Answer Answer);

        public event NumberWideButtonSelected NumberWideSelected;

        public AWindowset WindowSetForNumberWideDisplay
        {
            get;
            set;
        }

        public Answer NumberWideAnswerIfOnlyOnePresent
        {
            get;
            set;
        }

        private EventHandler LayoutUpdatedEventHandler
        {
            get;
            set;
        }

        public bool NumberWideButtonsComputed
        {
            get;
            set;
        }

        public bool StartedLoadingWindowSet
        {
            get;
            set;
        }

        public bool FinishedLoadingWindowSet
        {
            get;
            set;
        }

        /// <summary>
        /// Constructor
        /// </summary>
        public ProductTreeImage(IProductTreeImage ProductTreeImage, string DisplayLabel, bool DisplayPartsMenu, bool DisplaySelectMenu)
        {
            this.InitializeComponent();

            // The strip stays collapsed until DisplayNumberWideAnswers finds at least two buttons
            // to show.
            this.grdNumberWide.Visibility = Visibility.Collapsed;

            // If label not set, use whatever label was originally in the product tree dbs file
            string LabelToDisplay = DisplayLabel ?? ProductTreeImage.DisplayName;
            this.textLabel.Text = LabelToDisplay;

            // Build the context menu
            if(DisplayPartsMenu || DisplaySelectMenu)
            {
                // When the constructor shows both items or hides the menu, DisplayPartsMenu and
                // DisplaySelectMenu read these visibilities back.
                RightClickMenu.Visibility = Visibility.Visible;
                mnuParts.Visibility = DisplayPartsMenu ? Visibility.Visible : Visibility.Collapsed;
                mnuSelect.Visibility = DisplaySelectMenu ? Visibility.Visible : Visibility.Collapsed;
            }
            else
            {
                RightClickMenu.Visibility = Visibility.Collapsed;
            }

            // Important that this user control knows the connection between the data and the UI 
            this.Tag = ProductTreeImage;

            //set image unfocused by default
            this.textLabel.Background = SystemColors.ControlBrush;
            this.Background = SystemColors.ControlBrush;
        }

        /// <summary>
        /// Event handlers for the right click menu items.
        /// </summary>
        private void mnuSelect_Click(object sender, RoutedEventArgs e)
        {
            if (ImageSelected != null)
            {
                ImageSelected(this, e);
            }
        }

        private void mnuParts_Click(object sender, RoutedEventArgs e)
        {
            if (PartsSelected != null)
            {
                PartsSelected(this, e);
            }
        }

        private void btnNumberWide_Click(object sender, RoutedEventArgs e)
        {
            if (NumberWideSelected != null)
            {
                // The event is marked handled only when a subscriber received it.
                NumberWideSelected(this, ((Button)sender).Tag as Answer);
                e.Handled = true;
            }
        }

        /// <summary>
        /// I think when this call is completed, the whole image is fully expanded and has its correct dimensions?
        /// From https://www.codeproject.com/Questions/5256725/Compute-drawn-size-of-Image
        /// </summary>
        private void UserControl_LayoutUpdated(object sender, EventArgs e)
        {
            // Only execute the handler one time
            this.LayoutUpdated -= UserControl_LayoutUpdated;

            if(LayoutUpdatedEventHandler != null)
            {
                LayoutUpdatedEventHandler(this, e);

                // Just in case
                LayoutUpdatedEventHandler = null;
            }
        }

        public void SubscribeToLayoutUpdated(EventHandler LayoutUpdatedEventHandler)
        {
            // Only one callback is kept. Subscribing again before a layout pass replaces the
            // earlier callback, but the handler is still attached twice and runs twice. The first
            // run clears the callback, so the callback still runs only once.
            this.LayoutUpdatedEventHandler = LayoutUpdatedEventHandler;
            this.LayoutUpdated += UserControl_LayoutUpdated;
        }

        /// <summary>
        /// Properties for keeping track of what the user wanted to do with the right click menu?
        /// </summary>
        public bool DisplayPartsMenu
        {
            get { return RightClickMenu.Visibility == Visibility.Visible && mnuParts.Visibility == Visibility.Visible; }
        }

        public bool DisplaySelectMenu
        {
            get { return RightClickMenu.Visibility == Visibility.Visible && mnuSelect.Visibility == Visibility.Visible; }
        }

        /// <summary>
        /// Displays the image indented with a hilited/colored label.
        /// </summary>
        public void DisplayAsFocused()
        {
            // A focused image has no margin. The unfocused 2/4 margin shifts the image, which
            // gives the pressed-in look.
            imgImage.Margin = new Thickness(0, 0, 0, 0);  // offset the image within the image control itself

            textLabel.Background = SystemColors.HighlightBrush;
            textLabel.Foreground = SystemColors.HighlightTextBrush;
        }

        /// <summary>
        /// Displays the image normally with a black label in the standard font. 
        /// </summary>
        public void DisplayAsUnfocused()
        {
            imgImage.Margin = new Thickness(0, 2, 0, 4);

            textLabel.Foreground = new SolidColorBrush(Colors.Black);
            // The label takes the control's current background, which may be the pressed shade.
            textLabel.Background = Background;

            // Don"t print the unfocused NumberWide button(s)
            grdNumberWide.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// This user control has been pressed and will stay pressed even when the mouse is not hovering over this control.
        /// </summary>
        public void DisplayAsPressed()
        {
            // Brushes are compared by reference. The label follows the control's pressed shade
            // only while it shares the control's background, which is the unfocused look, so a
            // focused highlight is left alone.
            if (textLabel.Background == this.Background)
                textLabel.Background = SystemColors.ControlDarkBrush;
            this.Background = SystemColors.ControlDarkBrush;
        }

        public void DisplayAsUnpressed()
        {
            if (textLabel.Background == this.Background)
                textLabel.Background = SystemColors.ControlBrush;
            this.Background = SystemColors.ControlBrush;
        }

        /// <summary>
        /// Sets the user control as focused.
        /// </summary>
        public void SetFocus()
        {
            this.textLabel.Focus();
        }

        /// <summary>
        /// Displays the buttons associated with the number wide the user can configure.
        /// </summary>
        /// <param name="Answers">The array of answers this user control can accept.</param>
        public void DisplayNumberWideAnswers(Answer[] Answers)
        {
            // The buttons are built only once per control. Later calls just show the strip again,
            // or keep it hidden when it has no buttons, and a different Answers array passed later
            // is ignored.
            if (NumberWideButtonsComputed)
            {
                grdNumberWide.Visibility = grdNumberWide.Children.Count > 0 ? Visibility.Visible : Visibility.Collapsed;
                return;
            }

            NumberWideButtonsComputed = true;

            var MaximumButtonRows = 5;
            var NumberOfButtonsOnLastRow = 0;
            var IncludeOther = false;

            // The thresholds scale with the control's Width. For Width 200, a caption under 40
            // allows up to 5 columns (10 buttons), one under 50 allows 4 (8 buttons), and anything
            // wider allows 3 (6 buttons).
            var LeftHalfMaxNumberWideButton = this.Width / 4; // Divide by four instead of two because we won't display the Other button during this calculation
            var LeftThirdMaxNumberWideButton = this.Width / 5;

            // Figure out the maximum number of rows needed to fit all the buttons
            foreach (var Answer in Answers)  // Need to know where the image width is optimized for as buttons increases from 0 to maximum
            {
                if (Answer == null)
                    break;

                var ButtonTextWidth = MeasureTextWidth(Answer.DisplayName, this.FontFamily, this.FontStyle, this.FontWeight, this.FontStretch, this.FontSize);
                ButtonTextWidth += 4;   // Couldn't figure out how to get thickness of border or inner margin or something so hardcode the extra room needed for a border and insets etc

                int MaxButtonRow;
                if(ButtonTextWidth < LeftThirdMaxNumberWideButton)
                    MaxButtonRow = 5;
                else if(ButtonTextWidth < LeftHalfMaxNumberWideButton)
                    MaxButtonRow = 4;
                else
                    MaxButtonRow = 3;
                    
                if(MaxButtonRow < MaximumButtonRows)
                {
                    // Lowering the limit is refused when the buttons already counted would not fit
                    // in two rows at the new width. Counting then stops, and the remaining answers
                    // get no button.
                    if(NumberOfButtonsOnLastRow + 1 > MaxButtonRow * 2)
                    {
                        // There are too many buttons for an image to display across the top of the image -- replace the image instead
                        break;
                    }
                    MaximumButtonRows = MaxButtonRow;
                }

                NumberOfButtonsOnLastRow += 1;

                // Two rows is the most the strip ever holds, so counting stops once both rows at
                // the current limit are full.
                if(NumberOfButtonsOnLastRow == (MaximumButtonRows * 2))
                    break;  // just in case NumberWide configured with more buttons than there is room for
            }

            // for case where ChooseAnswer() is called with only one answer passed to it
            this.NumberWideAnswerIfOnlyOnePresent = NumberOfButtonsOnLastRow == 1 ? Answers[0] : null;

            if(NumberOfButtonsOnLastRow == 1)
            {
                // Just show the image -- do not need to define buttons to configure NumberWide
                this.grdNumberWide.Visibility = Visibility.Collapsed;
                return;
            }

            // Last button is always "Other"
            IncludeOther = NumberOfButtonsOnLastRow < Answers.Length && Answers[NumberOfButtonsOnLastRow] != null;
            if(IncludeOther)
            {
                // Once we have experience with lots of models & applications, consider adding a limit on the
                // width of the "Other" button. E.g., make it always at least 3 (or some other number).
                // This might not be necessary if the user control sliced the "Answers" array before passing it to this method.
                if (NumberOfButtonsOnLastRow < (MaximumButtonRows * 2))
                    NumberOfButtonsOnLastRow += 1;  // Need to include "Other" button
            }

            // Define the number of columns -- if we are here, NumberOfButtonsOnLastRow to be displayed is greater than 1

            var CurrentNumberOfColumns = MaximumButtonRows;

            // The column count shrinks toward 3 for as long as the buttons still fit in two rows.
            // With a limit of 5 and 6 buttons, it drops to 4 (6 <= 8) and then to 3 (6 <= 6).
            for (int i = CurrentNumberOfColumns - 1; i >= 3; i--)
            {
                if (NumberOfButtonsOnLastRow > (i * 2))
                {
                    break;
                }
                CurrentNumberOfColumns = i;
            }

            // When every button fits on one row, the column count widens to exactly the button
            // count so the row has no empty cells. With 4 buttons and 3 columns, the count becomes
            // 4.
            if (NumberOfButtonsOnLastRow > CurrentNumberOfColumns)
            {
                for (int i = CurrentNumberOfColumns + 1; i <= MaximumButtonRows; i++)
                {
                    if (NumberOfButtonsOnLastRow <= i)
                    {
                        CurrentNumberOfColumns = i;
                        break;
                    }
                }
            }

            this.grdNumberWide.Columns = CurrentNumberOfColumns;

            // Each row is given a fixed height of 20, so the strip is either 20 or 40 high.
            var CurrentNumberOfRows = NumberOfButtonsOnLastRow > CurrentNumberOfColumns ? 2 : 1;
            this.grdNumberWide.Rows = CurrentNumberOfRows;
            this.grdNumberWide.Height = CurrentNumberOfRows * 20;

            for(int i = 0; i < NumberOfButtonsOnLastRow; i++)
            {
                Answer AnswerButton;
                string Content;
                string ToolTip;

                // The "Other" button is always the last one, and its null Tag is what
                // btnNumberWide_Click and SelectNumberWideFromKeyboard pass on.
                if(IncludeOther && i == (NumberOfButtonsOnLastRow - 1))
                {
                    Content = Strings.ButtonTextOther;
                    AnswerButton = null;  // For calls to Choose, 'null' means "Don't care what the number wide you use".
                    ToolTip = Strings.UseAnyOtherNumberWide;
                }
                else
                {
                    AnswerButton = Answers[i];
                    Content = AnswerButton.DisplayName;
                    ToolTip = Strings.UseThisNumberWide;
                }

                var NumberWideButton = new Button();
                // Because the buttons are not focusable, keyboard focus stays with the label that
                // SetFocus targets.
                NumberWideButton.Focusable = false;
                NumberWideButton.Tag = AnswerButton;
                NumberWideButton.Content = Content;
                NumberWideButton.ToolTip = ToolTip;

                NumberWideButton.Click += btnNumberWide_Click;

                this.grdNumberWide.Children.Add(NumberWideButton);
                // Buttons fill row 0 left to right and then row 1. With 3 columns, button index 4
                // goes to row 1, column 1.
                Grid.SetRow(NumberWideButton, i < CurrentNumberOfColumns ? 0 : 1);
                Grid.SetColumn(NumberWideButton, i % CurrentNumberOfColumns);
            }

            this.grdNumberWide.Visibility = Visibility.Visible;
        }

        public bool SelectNumberWideFromKeyboard(string DigitString)
        {
            // Without a subscriber, a key press selects nothing and is reported as not handled.
            if (NumberWideSelected == null) return false;

            var Found = false;
            var ButtonIndex = 0;
            foreach(var NumberWideButton in this.NumberWideButtons())
            {
                // Nothing can be picked while the strip is collapsed, even though the buttons
                // still exist.
                if(this.grdNumberWide.Visibility == Visibility.Visible && NumberWideButton.IsEnabled)
                {
                    // An empty or null DigitString picks the "Other" button, which is the one
                    // whose Tag is null.
                    if(string.IsNullOrEmpty(DigitString))
                    {
                        if(NumberWideButton.Tag == null)
                            Found = true;
                    }
                    else
                    {
                        // Matching is a substring test, and the first button in order wins. For
                        // example, "1" matches a caption of "12" if that button comes before one
                        // captioned "1".
                        if(NumberWideButton.Content.ToString().Contains(DigitString))
                            Found = true;
                    }
                }

                if (Found)
                {
                    NumberWideSelected(this, NumberWideButton.Tag as Answer);
                    break;
                }

                ButtonIndex += 1;
            }

            return Found;
        }

        public void SetImage(BitmapImage NewImage)
        {
            this.imgImage.Source = NewImage;
        }

        /// <summary>
        /// Get the text width for the given font and text.
        /// </summary>
        /// <param name="text"> Text used for measurement. </param>
        /// <param name="fontFamily"> FontFamily for measurement. </param>
        /// <param name="fontStyle"> FontStyle for measurement. </param>
        /// <param name="fontWeight"> FontWeight for measurement. </param>
        /// <param name="fontStretch"> FontStretch for measurement. </param>
        /// <param name="fontSize"> FontSize for measurement. </param>
        /// <returns> Width of measured text. </returns>
        private static double MeasureTextWidthFormattedText(string text, FontFamily fontFamily, FontStyle fontStyle, FontWeight fontWeight, FontStretch fontStretch, double fontSize)
        {
            FormattedText formattedText = new FormattedText(
                text,
                System.Globalization.CultureInfo.CurrentCulture,
                FlowDirection.LeftToRight,
                new Typeface(fontFamily, fontStyle, fontWeight, fontStretch),
                fontSize,
                Brushes.Black);

            return formattedText.Width;
        }

        // From https://www.codeproject.com/articles/1180209/calculate-the-exact-size-of-text-before-rendering
        public static double MeasureTextWidth(string text, FontFamily fontFamily, FontStyle fontStyle, FontWeight fontWeight, FontStretch fontStretch, double fontSize)
        {
            Typeface typeface = new Typeface(fontFamily, fontStyle, fontWeight, fontStretch);

            // get glyph typeface (one of the basic metric info objects)
            GlyphTypeface glyphTypeface;

            // Measuring glyph by glyph needs a glyph typeface, and every character must be present
            // in its glyph map. If either is missing, the whole string is measured with
            // FormattedText instead.
            if (!typeface.TryGetGlyphTypeface(out glyphTypeface))
            {
                // default to older method
                return MeasureTextWidthFormattedText(text, fontFamily, fontStyle, fontWeight, fontStretch, fontSize);
            }

            // total width
            double totalWidth = 0;

            // go through each character in the text
            for (int i = 0; i < text.Length; i++)
            {
                // get character
                char character = text[i];

                // get the glyph's index
                ushort glyphIndex;

                if (!glyphTypeface.CharacterToGlyphMap.TryGetValue(character, out glyphIndex))
                {
                    // default to older method
                    return MeasureTextWidthFormattedText(text, fontFamily, fontStyle, fontWeight, fontStretch, fontSize);
                }

                // total width
                var width = glyphTypeface.AdvanceWidths[glyphIndex] * fontSize;

                totalWidth += width;
            }

            return totalWidth;
        }

        private IEnumerable<Button> NumberWideButtons()
        {
            foreach (Button Button in this.grdNumberWide.Children)
            {
                yield return Button;
            }
        }
    }
}
