using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class PricingHelperFunctionsTests
    {
        private static clsLineItem Line(double customerExtended, double twoStepExtended, bool taxable)
        {
            return new clsLineItem { CustomerExtendedPrice = customerExtended, TwoStepExtendedPrice = twoStepExtended, CustomerIsTaxable = taxable, Quantity = 3 };
        }

        // The taxable amount of a quote: its taxable lines' customer prices, an optional item's price per unit of its
        // line, less the payment discount; a one-step quote counts the two-step prices, and a must-tax code every line.
        [Fact]
        public void TheTaxableAmountCountsTaxableLinesAndOptionalItemsLessTheDiscount()
        {
            var quote = new clsQuotation { PaymentDiscountPercent = 2 };
            var master = new clsLineItemMaster();
            clsLineItem window = Line(1000, 800, true);
            clsLineItem optional = Line(10, 5, true);
            optional.ConfiguratorType = ConfiguratorTypes.OptionalItem;
            window.LineItems.Add(optional);
            master.AddLineItem(window);
            master.AddLineItem(Line(500, 400, false));
            quote.LineItemMasters.Add(master);

            double taxable = 0;
            PricingHelperFunctions.calcTaxable(ref taxable, quote);
            Assert.Equal((1000 + 10 * 3) * 0.98, taxable, 6);

            PricingHelperFunctions.calcTaxable(ref taxable, true, quote);
            Assert.Equal((1000 + 30 + 500) * 0.98, taxable, 6);

            quote.QuoteType = QuoteTypes.OneStep;
            PricingHelperFunctions.calcTaxable(ref taxable, quote);
            Assert.Equal((800 + 5 * 3) * 0.98, taxable, 6);
        }
    }
}
