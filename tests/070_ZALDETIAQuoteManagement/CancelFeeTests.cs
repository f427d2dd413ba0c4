using System.Windows.Forms;
using Xunit;
using ZALDETIA.QuoteManagement;

namespace Suite.Tests
{
    public class CancelFeeTests
    {
        // The cancellation fee dialog: a percentage of the line's net price gives the fee; an amount above the net
        // price is refused (fee 0, OK disabled).
        [Fact]
        public void PercentageOfTheNetPriceGivesTheFeeAndAnAmountAboveItIsRefused()
        {
            using (var dialog = new CancelFee(null, 200))
            {
                Control percentage = dialog.Controls.Find("txtPercentage", true)[0];
                Control amount = dialog.Controls.Find("txtAmount", true)[0];
                Control ok = dialog.Controls.Find("btnOK", true)[0];

                percentage.Text = "25";
                Assert.Equal(50, dialog.Amount, 6);
                Assert.True(ok.Enabled);

                amount.Text = "250";
                Assert.Equal(0, dialog.Amount);
                Assert.False(ok.Enabled);
            }
        }
    }
}
