/*
 * Drives a DescriptionControl through Initialize and then RefreshData, using a window group whose
 * mulled units carry mocked common libraries. It then reads back each tab's title and the text of
 * the one TextBox inside that tab's ViewDescriptionControl. One test checks that each unit's
 * generated text lands on its own tab in unit order, and that the group-level description is
 * requested once. The other checks that a unit with no common library replaces every unit tab with
 * a single error tab that carries the exception text.
 */
using System.Linq;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.DECGraphic;
using Xunit;

namespace Suite.Tests
{
    public class DescriptionControlTests
    {
        // A window group of mulled units, each with a PK common library of the test's own that writes its
        // unit's description when asked to.
        private static DecGraphicConfiguration Configure(Mock<MIREVELLibrary> library, params string[] descriptions)
        {
            WindowGroup group = new WindowGroup(new Mock<IAppDataAccess>().Object, null);
            group.LibraryObject = library.Object;
            MullWindowGroupList units = new MullWindowGroupList();
            foreach (string text in descriptions)
            {
                MullWindowGroups unit = new MullWindowGroups();
                // A null entry leaves the unit's CommonDLL unset, which the error test uses to
                // make description generation fail.
                if (text != null)
                {
                    Mock<MIREVELCommon> common = new Mock<MIREVELCommon>();
                    // SetupProperty turns ShortDescription into a stored property, so the value
                    // the callback assigns during GenerateDescriptions is the one the control
                    // reads back.
                    common.SetupProperty(c => c.ShortDescription);
                    common.Setup(c => c.GenerateDescriptions()).Callback(() => common.Object.ShortDescription = text);
                    unit.CommonDLL = common.Object;
                }
                units.Add(unit);
            }
            group.mullWindowGroups = units;
            // Only the group argument carries data; each other constructor argument is null,
            // false, zero or a default value.
            return new DecGraphicConfiguration(group, false, null, null, false, false, null, default(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus),
                0, false, 0, false, false, false, null, null, false, null);
        }

        /// <summary>
        /// Returns the tab titles and, through the out parameter, the text of each tab's
        /// description box. Single() fails the test if a page holds anything other than one
        /// ViewDescriptionControl with one TextBox.
        /// </summary>
        private static string[] Tabs(DescriptionControl control, out string[] texts)
        {
            TabControl tabs = control.Controls.OfType<TabControl>().Single();
            texts = tabs.TabPages.Cast<TabPage>().Select(p => p.Controls.OfType<ViewDescriptionControl>().Single().Controls.OfType<TextBox>().Single().Text).ToArray();
            return tabs.TabPages.Cast<TabPage>().Select(p => p.Text).ToArray();
        }

        [Fact]
        public void TheDescriptionTabShowsEachMulledUnitsGeneratedDescriptionOnItsOwnNumberedTab()
        {
            Mock<MIREVELLibrary> library = new Mock<MIREVELLibrary>();
            using (DescriptionControl control = new DescriptionControl())
            {
                control.Initialize(Configure(library, "36 x 48 Casement", "30 x 48 Picture"), null, false);
                control.RefreshData();

                string[] texts;
                // Example: the two descriptions give two tabs, and their boxes read "36 x 48
                // Casement" then "30 x 48 Picture".
                Assert.Equal(2, Tabs(control, out texts).Length);
                Assert.Equal(new[] { "36 x 48 Casement", "30 x 48 Picture" }, texts);
                // Two units still yield exactly one call to the library's group-level description
                // generator.
                library.Verify(l => l.GenerateWindowgroupDescription(It.IsAny<GenerateWindowgroupDescriptionParams>()), Times.Once());
            }
        }

        [Fact]
        public void AUnitWhoseDescriptionCannotBeGeneratedLeavesOneErrorTabInPlaceOfTheUnitsTabs()
        {
            Mock<MIREVELLibrary> library = new Mock<MIREVELLibrary>();
            using (DescriptionControl control = new DescriptionControl())
            {
                // The first round builds a good unit tab, so the second round must replace it; in
                // the second round the extra null unit makes generation fail.
                control.Initialize(Configure(library, "36 x 48 Casement"), null, false);
                control.RefreshData();
                control.Initialize(Configure(library, "36 x 48 Casement", null), null, false);
                control.RefreshData();

                string[] texts;
                // Only the one error tab remains, titled by the resource string, and its text
                // names the exception.
                Assert.Equal(new[] { WeltaRia.DECGraphic.DecGraphicResources.Strings.DescriptionTabError }, Tabs(control, out texts));
                Assert.Contains("NullReferenceException", texts[0]);
            }
        }
    }
}
