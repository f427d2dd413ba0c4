/*
 * Drives the warranty dialog for one line item with a mocked data access that returns three
 * warranty lengths: two for warranty 3 and one for warranty 4. The line holds warranty 3 at length
 * ID 10. The length box must offer only warranty 3's two lengths, with the first selected. Picking
 * the second and clicking OK must report edits and a needed repricing, and must write ID 11 into
 * the line.
 */
using System.Windows.Forms;
using Moq;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class WarrantyInformationTests
    {
        // The line items toolbar's Warranty button: the line's warranty is offered its own lengths; choosing another
        // length and OK writes it into the line and asks for a pricing update.
        [Fact]
        public void ChangingAWarrantyLengthUpdatesTheLineAndAsksForRepricing()
        {
            var data = new Mock<IDataAccess>();
            data.Setup(d => d.GetAllWarrantyLengths()).Returns(new WarrantyLengthList
            {
                new WarrantyLength { ID = 10, WarrantyID = 3, Length = 5 },
                new WarrantyLength { ID = 11, WarrantyID = 3, Length = 10 },
                new WarrantyLength { ID = 12, WarrantyID = 4, Length = 20 }
            });
            var line = new clsLineItem();
            line.Warranties = new LineItemWarrantyList { new LineItemWarranty { WarrantyID = 3, WarrantyLengthID = 10 } };

            using (var form = new WarrantyInformation(data.Object, null, line))
            {
                form.Show();
                var lengths = (ComboBox)form.Controls.Find("cboLength", true)[0];
                // Two items, not three, because the length with ID 12 belongs to warranty 4.
                Assert.Equal(2, lengths.Items.Count);
                Assert.Equal(0, lengths.SelectedIndex);
                lengths.SelectedIndex = 1;
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.True(form.EditsMade);
                Assert.True(form.PricingUpdateNeeded);
            }

            // This is checked after the form is disposed, so the new length is held by the line
            // object the test passed in.
            Assert.Equal(11, line.Warranties[0].WarrantyLengthID);
        }
    }
}
