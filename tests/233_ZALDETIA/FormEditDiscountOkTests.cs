using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.QuotePreferences;

namespace Suite.Tests
{
    public class FormEditDiscountOkTests
    {
        // Preferences > Discount codes > Edit: text that is no number (pasted into the box) keeps the dialog open on OK,
        // so the list never reads a percentage from it.
        [Fact]
        public void OkWithTextThatIsNoNumberKeepsTheDialogOpen()
        {
            using (var form = new FormEditDiscount(null, "12.5", MarkupTypes.Markup))
            {
                form.Show();
                var box = (TextBox)form.Controls.Find("textName", true)[0];
                var ok = (Button)form.Controls.Find("butOK", true)[0];

                box.Text = "12,,5%";
                ok.PerformClick();
                Assert.Equal(DialogResult.None, form.DialogResult);

                box.Text = "7.5";
                ok.PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(7.5, form.Precentage, 3);
            }
        }
    }
}
