using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.QuotePreferences;

namespace Suite.Tests
{
    public class FormEditDiscountTests
    {
        // The quote preferences' discount editor starts from the percentage it is given (a number only) and hands back what
        // the user leaves in the box; an empty box reads as 0.
        [Fact]
        public void StartsFromTheGivenPercentageAndReadsWhatIsLeftInTheBox()
        {
            using (var form = new FormEditDiscount(null, "12.5", MarkupTypes.Markup))
            {
                form.Show();
                Assert.Equal(12.5, form.Precentage, 3);
                var box = (TextBox)form.Controls.Find("textName", true)[0];
                box.Text = "7";
                Assert.Equal(7.0, form.Precentage, 3);
                box.Text = "";
                Assert.Equal(0.0, form.Precentage, 3);
            }
            using (var form = new FormEditDiscount(null, "not a number", MarkupTypes.Markup))
                Assert.Equal(0.0, form.Precentage, 3);
        }
    }
}
