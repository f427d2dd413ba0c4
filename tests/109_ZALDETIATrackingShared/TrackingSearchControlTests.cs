using System.Windows.Forms;
using Xunit;
using ZALDETIA.TrackingShared;

namespace Suite.Tests
{
    public class TrackingSearchControlTests
    {
        // The tracking search bar lists only the enabled kinds, yet hands on the kind's own number (3 = shipment),
        // with the text trimmed; a blank text searches nothing.
        [Fact]
        public void SearchHandsOnTheChosenKindsNumberAndTheTrimmedText()
        {
            using (var control = new TrackingSearchControl())
            {
                control.Initialize(false, true, false, true);
                var combo = Find<ComboBox>(control);
                var text = Find<TextBox>(control);
                int option = -1; string searched = null; int calls = 0;
                control.Search += (o, s) => { option = o; searched = s; calls++; };

                combo.SelectedIndex = 1;
                text.Text = "  ";
                control.DoSearch();
                Assert.Equal(0, calls);

                text.Text = " SH1042 ";
                control.DoSearch();
                Assert.Equal(3, option);
                Assert.Equal("SH1042", searched);
            }
        }

        private static T Find<T>(Control parent) where T : Control
        {
            foreach (Control c in parent.Controls)
            {
                if (c is T t) return t;
                var inner = Find<T>(c);
                if (inner != null) return inner;
            }
            return null;
        }
    }
}
