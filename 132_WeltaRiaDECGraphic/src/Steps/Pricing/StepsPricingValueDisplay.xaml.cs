/*
 * Shows one price modification as a single line of text, filling the PricingTabPriceModDisplay
 * format with the display name and the amount in currency form.
 */
using System.Windows;
using System.Windows.Controls;
using WeltaRia.BusinessLogic.Resources;


namespace WeltaRia.DECGraphic.Steps.Pricing
{
    /// <summary>
    /// Interaction logic for StepsPricingValueDisplay.xaml
    /// </summary>
    public partial class StepsPricingValueDisplay : UserControl
    {
        /// <summary>
        /// Default constructor.
        /// </summary>
        public StepsPricingValueDisplay()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Overloaded additional constructor.
        /// </summary>
        /// <param name="modInfo"></param>
        public StepsPricingValueDisplay(StepsPriceModDisplayInfo modInfo)
            : this()
        {
            // Without a value, the amount slot gets an empty string, so only the name and the
            // format's own text appear; e.g. 12.5 formats as "$12.50" under a US culture.
            if (modInfo.ModValue.HasValue)
            {
                textBlockPricingDisplay.Text = string.Format(Strings.PricingTabPriceModDisplay, modInfo.DisplayName, modInfo.ModValue.Value.ToString("c"));
            }
            else
            {
                textBlockPricingDisplay.Text = string.Format(Strings.PricingTabPriceModDisplay, modInfo.DisplayName, string.Empty);
            }
        }
    }
}
