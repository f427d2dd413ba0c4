/*
 * Checks that the hide or show pricing choice of PricingWorksheetControl outlives one control: one
 * worksheet sets it and a second one reads it. ShowHidePricingSetting is called with null to apply
 * the kept choice, with true to show pricing, and with the button to toggle it.
 */
using System.Windows.Forms;
using DorroTo.LineItemControl;
using Xunit;

namespace Suite.Tests
{
    public class PricingWorksheetControlTests
    {
        [Fact]
        public void TheHidePricingButtonTogglesTheGeneralPricingFieldsAndTheChoiceIsKept()
        {
            using (PricingWorksheetControl worksheet = new PricingWorksheetControl())
            using (PricingWorksheetControl nextWorksheet = new PricingWorksheetControl())
            {
                Button hideButton = (Button)worksheet.Controls.Find("btnHideGeneralPricing", true)[0];
                Button nextHideButton = (Button)nextWorksheet.Controls.Find("btnHideGeneralPricing", true)[0];
                worksheet.ShowHidePricingSetting(null);
                // Records the kept state before the test changes it, so the end can restore it.
                bool shownBefore = hideButton.Text == "Hide pricing";

                worksheet.ShowHidePricingSetting(true);
                Assert.Equal("Hide pricing", hideButton.Text);
                worksheet.ShowHidePricingSetting(hideButton);
                Assert.Equal("Show pricing", hideButton.Text);

                // The next worksheet starts from the kept choice.
                nextWorksheet.ShowHidePricingSetting(null);
                Assert.Equal("Show pricing", nextHideButton.Text);

                // Toggles back if pricing was shown at the start, which restores the kept choice
                // for later tests.
                if (shownBefore)
                {
                    nextWorksheet.ShowHidePricingSetting(nextHideButton);
                }
            }
        }
    }
}
