/*
 * Opens the graphic configurator's FormMain on a window group of two one-window units and one
 * mulled line, then drives the form's controls. The data access, library and line DLLs are loose
 * Moq mocks. One test checks the unit tree on opening and the dialog result before and after
 * Accept. The other pushes text through the quantity box's lost-focus handling and checks the
 * group's Quantity.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.DEC;
using WeltaRia.DECGraphic;
using Xunit;
using TreeNode = System.Windows.Forms.TreeNode;

namespace Suite.Tests
{
    public class FormMainTests
    {
        // The graphic configurator on a group of two one-window units, whose wrapping line's libraries are the test's
        // own (their members answer empty).
        private static FormMain Open(out WindowGroup group)
        {
            // DefaultValue.Mock makes an unset member with a mockable return type hand back a
            // further mock instead of null, so the form can call into the data access without each
            // call being set up.
            Mock<IAppDataAccess> da = new Mock<IAppDataAccess> { DefaultValue = DefaultValue.Mock };
            da.Setup(d => d.GetGrilleEngine()).Returns(new Mock<AGrilleEngine>().Object);
            group = new WindowGroup(da.Object, null);
            group.LibraryObject = new Mock<MIREVELLibrary> { DefaultValue = DefaultValue.Mock }.Object;
            ParadigmPlusAppConfig config = new ParadigmPlusAppConfig((string)null);
            group.ParadigmPlusAppConfig = config;
            // Two windowsets of one window each give the tree its two unit nodes under the root.
            for (int i = 0; i < 2; i++)
            {
                Windowset ws = new Windowset(da.Object);
                ws.Windows.Add(new Window { SubUnitType = SubUnitTypes.NotSpecified, ID = Guid.NewGuid() });
                group.WindowSets.Add(ws);
            }
            MullWindowGroups line = new MullWindowGroups();
            line.CommonDLL = new Mock<MIREVELCommon> { DefaultValue = DefaultValue.Mock }.Object;
            line.WrappingDLL = new Mock<MIREVELWrapping> { DefaultValue = DefaultValue.Mock }.Object;
            group.mullWindowGroups = new MullWindowGroupList { line };
            // The last argument is a live ConfigurationSessionPerformanceInfo rather than null.
            DecGraphicConfiguration dec = new DecGraphicConfiguration(group, false, null, null, false, false, null, default(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus),
                0, false, 0, false, false, false, null, null, false, new ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo());
            return new FormMain(dec, new ConfiguratorAppObject(AppDomain.CurrentDomain.BaseDirectory, config, null), null);
        }

        /// <summary>
        /// Finds a control by name anywhere below the parent; Single() fails if the name is absent
        /// or repeated.
        /// </summary>
        private static T Find<T>(Control parent, string name) where T : Control
        {
            return (T)parent.Controls.Find(name, true).Single();
        }

        [Fact]
        public void TheConfiguratorOpensWithTheGroupsUnitsSelectedAndReportsCancelUntilAccepted()
        {
            WindowGroup group;
            using (FormMain form = Open(out group))
            {
                TreeView tree = Find<UnitAndPricingControl>(form, "unitAndPricingControl1").Controls.Find("treeViewUnits", true).OfType<TreeView>().Single();
                // The root holds one child per windowset, and the root itself is the selected node
                // when the form opens.
                Assert.Equal(2, tree.Nodes[0].Nodes.Count);
                Assert.Same(tree.Nodes[0], tree.SelectedNode);

                // The result is read after Show and before Accept: until the button is clicked it
                // reports Cancel.
                form.Show();
                Assert.Equal(DecDialogResults.Cancel, ((IDecInterface)form).DecDialogResult);
                Find<Button>(form, "btnAccept").PerformClick();

                Assert.Equal(DecDialogResults.Accept, ((IDecInterface)form).DecDialogResult);
            }
        }

        [Fact]
        public void AWholeQuantityBecomesTheGroupsQuantityAndOtherTextPutsItBack()
        {
            WindowGroup group;
            using (FormMain form = Open(out group))
            {
                TextBox quantity = Find<TextBox>(form, "textQuantity");
                // OnLostFocus is protected on Control, so reflection is used to run the box's
                // lost-focus handling without moving focus.
                MethodInfo lostFocus = typeof(Control).GetMethod("OnLostFocus", BindingFlags.Instance | BindingFlags.NonPublic);

                // Example: "3" is a whole number, so the group's Quantity becomes 3.
                quantity.Text = "3";
                lostFocus.Invoke(quantity, new object[] { EventArgs.Empty });
                Assert.Equal(3f, group.Quantity);

                // Text that is not a number leaves Quantity at 3, and the box is rewritten to show
                // "3" again.
                quantity.Text = "abc";
                lostFocus.Invoke(quantity, new object[] { EventArgs.Empty });
                Assert.Equal(3f, group.Quantity);
                Assert.Equal("3", quantity.Text);
            }
        }
    }
}
