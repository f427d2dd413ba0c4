using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class WarrantyAndCardEntryTests
    {
        // A client edited where no warranties are set up (the editor hides its warranty list) is saved with the
        // warranties it already had.
        [Fact]
        public void ClientKeepsItsWarrantiesWhenNoneAreOffered()
        {
            using (var associations = new WarrantyAssociations())
            {
                associations.Initialize(null, new List<int> { 3, 7 }, new WarrantyList());

                Assert.Equal(new[] { 3, 7 }, associations.AssociatedWarranties);
            }
        }

        // Clear on the card entry of a payment, which shows no card type, empties the fields instead of failing.
        [Fact]
        public void CardEntryWithoutCardTypeClears()
        {
            using (var form = new formCreditCardEntry(false, false, false, true, true, false, false, false))
            {
                Control name = form.Controls.Find("txtNameOnCard", true)[0];
                name.Text = "Jane Doe";

                typeof(formCreditCardEntry).GetMethod("butClear_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });

                Assert.Equal(string.Empty, name.Text);
            }
        }
    }
}
