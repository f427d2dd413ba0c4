using System.Collections;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class UnitTestProcessTests
    {
        private static T Find<T>(Control parent) where T : Control
        {
            foreach (Control c in parent.Controls)
            {
                T found = c as T ?? Find<T>(c);
                if (found != null) return found;
            }
            return null;
        }

        // Every unit of the run is built by a configurator of its own. One that cannot be set up (here the user files
        // beside the program are missing) marks its row as an error in red, keeps the exception's text for the row, and
        // the run goes on with the next unit.
        [Fact]
        public void AUnitWhoseConfiguratorCannotBeSetUp_IsReportedAsAnError_AndTheRunGoesOn()
        {
            var units = new ArrayList
            {
                new WindowSetData { WSID = 12, NumberWide = 1, Name = "Casement" },
                new WindowSetData { WSID = 14, NumberWide = 2, Name = "Slider" }
            };
            using (var process = new UnitTestProcess(units, 2, false, false, true, true, false,
                LocalDataAccessTypes.SQLite, false, CompiledPKDLLTypes.VBNET, null, 0))
            {
                process.RunConversion();

                ListView list = Find<ListView>(process);
                Assert.Equal(new[] { "12", "14" }, list.Items.Cast<ListViewItem>().Select(i => i.Text));
                Assert.Equal(new[] { "Casement", "Slider" }, list.Items.Cast<ListViewItem>().Select(i => i.SubItems[2].Text));
                Assert.All(list.Items.Cast<ListViewItem>(), i => { Assert.Equal("ERROR", i.SubItems[1].Text); Assert.Equal(Color.Red, i.BackColor); });

                // the list raises its selection event once it has a window
                Assert.NotEqual(System.IntPtr.Zero, list.Handle);
                list.Items[1].Selected = true;
                Assert.Contains("UserSecurity.xml", Find<RichTextBox>(process).Text);
            }
        }
    }
}
