/*
 * Fills the billing tab from a quote with one line and checks two of its totals. The application
 * object and its configuration are made without running their constructors, and only a user is
 * added to them.
 */
using System.Runtime.Serialization;
using System.Windows.Forms;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class MasterControlQuoteBillingInfoTests
    {
        // The quote's billing tab totals its lines: the extended list price and the net before the payment discount.
        [Fact]
        public void BillingTabTotalsTheQuotesLines()
        {
            // GetUninitializedObject skips the constructor, so every field keeps its default
            // except those set below.
            var app = (clsApplicationObject)FormatterServices.GetUninitializedObject(typeof(clsApplicationObject));
            app.AppConfig = (clsApplicationConfiguration)FormatterServices.GetUninitializedObject(typeof(clsApplicationConfiguration));
            app.User = new clsUser();
            var quote = new clsQuotation();
            var master = new clsLineItemMaster();
            // The list total comes from CustomerListPrice times Quantity (100 × 3 = 300). The net
            // comes from CustomerExtendedPrice, 270.
            master.AddLineItem(new clsLineItem { CustomerListPrice = 100, Quantity = 3, CustomerExtendedPrice = 270 });
            quote.LineItemMasters.Add(master);

            using (var tab = new MasterControlQuoteBillingInfo())
            {
                tab.AppObject = app;
                tab.Initialize(quote, null);
                // Formatting with "C" in the current culture keeps the assertion independent of
                // the machine's currency settings.
                Assert.Equal(300d.ToString("C"), tab.Controls.Find("txtTotalListPrice", true)[0].Text);
                Assert.Equal(270d.ToString("C"), tab.Controls.Find("txtNetBeforePaymentDiscount", true)[0].Text);
            }
        }
    }
}
