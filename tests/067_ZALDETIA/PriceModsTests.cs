using Xunit;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.PriceMods;

namespace Suite.Tests
{
    public class PriceModsTests
    {
        // Without a configuration or a user nobody may edit: the form only shows the lists and reports nothing changed.
        [Fact]
        public void WithoutRightsThePriceModsFormIsViewOnlyAndChangesNothing()
        {
            var priceMods = new clsNameValueVisibleList { new clsNameValueVisible("Grilles", "25", true) };
            var discounts = new clsNameValueVisibleList { new clsNameValueVisible("Dealer", "10", true) };

            using (var form = new FormPriceModsDiscounts(priceMods, discounts, new clsNameValueVisibleList(), 250, null, null, false, new clsNameValueVisibleList(), false))
            {
                Assert.True(form.ViewOnly);
                Assert.False(form.UpdatedPriceMods);
                Assert.False(form.UpdatedDiscounts);
                Assert.Equal("25", form.GetUpdatedPriceMods()[0].Value);
            }
        }
    }
}
