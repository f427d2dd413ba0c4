using System.Windows;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// A wrapper class for <see cref="AnswerTextBlock"/> for DEC answers to be added price difference type.
    /// </summary>
    public class AnswerPriceTextBlock : AnswerTextBlock
    {
        /// <summary>
        /// Dependency property, price difference type.
        /// </summary>
        public static readonly DependencyProperty PricingDifferenceTypeProperty =
        DependencyProperty.Register("PricingDifferenceType", typeof(int), typeof(AnswerPriceTextBlock));

        /// <summary>
        /// Gets or sets the type of the difference pricing.
        /// </summary>
        public int PricingDifferenceType
        {
            get { return (int)GetValue(PricingDifferenceTypeProperty); }
            set { SetValue(PricingDifferenceTypeProperty, value); }
        }
    }
}
