/*
 * Exercises the contact panel control: after ContactsData is assigned, the test finds the text box
 * showing one value by walking every nested control, edits it, and checks the raised events and
 * the updated data.
 */
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Contacts;

namespace Suite.Tests
{
    public class ContactsTests
    {
        /// <summary>
        /// A depth-first walk that yields each child before its own descendants, so text boxes
        /// inside nested panels are found too.
        /// </summary>
        private static System.Collections.Generic.IEnumerable<Control> All(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                yield return child;
                foreach (Control grandChild in All(child))
                    yield return grandChild;
            }
        }

        // The quote header's contact panel shows the contact; loading it changes nothing, typing in a field reports the
        // field, marks the quote dirty and goes into ContactsData.
        [Fact]
        public void ContactsControl_ShowsTheContact_AndAnEditMarksTheQuoteDirty()
        {
            using (ContactsControl control = new ContactsControl())
            {
                bool dirty = false;
                string changedField = null;
                control.QuoteSetDirty += () => dirty = true;
                control.ContactFieldChanged += (field, value) => changedField = field;

                control.ContactsData = new ClientsStruct { ShipName = "Acme Glass", BillCity = "Springfield" };
                Assert.False(dirty);

                // Single throws unless exactly one text box shows that value, so the lookup also
                // proves the value is displayed exactly once.
                TextBox name = All(control).OfType<TextBox>().Single(t => t.Text == "Acme Glass");
                name.Text = "Acme Windows";

                Assert.True(dirty);
                Assert.Equal("ShipName", changedField);
                Assert.Equal("Acme Windows", control.ContactsData.ShipName);
                Assert.Equal("Springfield", control.ContactsData.BillCity);
            }
        }
    }
}
