// OptionButton, used by ucTouchQuoteAssessmentGrid and its XAML: the grid's line option buttons (arrow, configure,
// camera, ...). An assessment button (text, image) whose text and image take styles of their own, like the other
// TouchQuote buttons.
using System.Windows;
using ZALDETIA.GeneralUI;

namespace WeltaRia.TouchQuote
{
    internal class OptionButton : AssessmentButton
    {
        public static DependencyProperty TextStyleProperty = DependencyProperty.Register("TextStyle", typeof(Style), typeof(OptionButton));
        public static DependencyProperty ImageStyleProperty = DependencyProperty.Register("ImageStyle", typeof(Style), typeof(OptionButton));

        public Style TextStyle
        {
            get { return (Style)GetValue(TextStyleProperty); }
            set { SetValue(TextStyleProperty, value); }
        }

        public Style ImageStyle
        {
            get { return (Style)GetValue(ImageStyleProperty); }
            set { SetValue(ImageStyleProperty, value); }
        }
    }
}
