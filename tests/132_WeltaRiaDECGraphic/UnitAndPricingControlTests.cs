using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.DECGraphic;
using Xunit;
using TreeNode = System.Windows.Forms.TreeNode;

namespace Suite.Tests
{
    public class UnitAndPricingControlTests
    {
        private class Picked
        {
            public List<AWindowset> WindowSets;
            public List<Guid> WindowIDs;
            public UnitAndPricingInitiatingControls From;
        }

        // A group of windowsets holding the given numbers of (plain, not sub-) units.
        private static WindowGroup Group(IDataAccess da, params int[] windowsPerSet)
        {
            WindowGroup group = new WindowGroup(da, null);
            group.ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null);
            foreach (int count in windowsPerSet)
            {
                Windowset ws = new Windowset(da);
                for (int i = 0; i < count; i++)
                {
                    ws.Windows.Add(new Window { SubUnitType = SubUnitTypes.Normal, ID = Guid.NewGuid() });
                }
                group.WindowSets.Add(ws);
            }
            return group;
        }

        private static UnitAndPricingControl Control(WindowGroup group, bool multiSelect, Picked picked)
        {
            UnitAndPricingControl control = new UnitAndPricingControl();
            control.Initialize(new DecGraphicConfiguration(group, false, null, null, false, false, null, default(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus),
                0, false, 0, false, false, false, null, null, false, null), multiSelect, null, null);
            control.SelectUnit += (sets, ids, from) => { picked.WindowSets = sets; picked.WindowIDs = ids; picked.From = from; };
            control.RefreshData(false, true);
            control.CreateControl();
            return control;
        }

        private static TreeView Tree(Control control)
        {
            return control is TreeView ? (TreeView)control : control.Controls.Cast<Control>().Select(Tree).FirstOrDefault(t => t != null);
        }

        private static Guid[] IDs(params AWindowset[] sets)
        {
            return sets.SelectMany(s => s.Windows.Cast<AWindow>()).Select(w => w.ID).ToArray();
        }

        [Fact]
        public void TheUnitTreeListsTheGroupsUnitsAndPickingOneReportsItsWindowsToTheScreen()
        {
            IDataAccess da = new Mock<IAppDataAccess>().Object;
            WindowGroup group = Group(da, 1, 2);
            Picked picked = new Picked();
            using (UnitAndPricingControl control = Control(group, true, picked))
            {
                TreeView tree = Tree(control);
                TreeNode units = tree.Nodes[0];
                Assert.Equal(WeltaRia.DECGraphic.DecGraphicResources.Strings.Units, units.Text);
                Assert.Equal(2, units.Nodes.Count);
                Assert.Empty(units.Nodes[0].Nodes);
                Assert.Equal(2, units.Nodes[1].Nodes.Count);

                tree.SelectedNode = units.Nodes[1];
                Assert.Same(group.WindowSets[1], Assert.Single(picked.WindowSets));
                Assert.Equal(IDs(group.WindowSets[1]), picked.WindowIDs);
                Assert.Equal(UnitAndPricingInitiatingControls.UnitTree, picked.From);

                tree.SelectedNode = units.Nodes[1].Nodes[1];
                Assert.Equal(new[] { group.WindowSets[1].Windows[1].ID }, picked.WindowIDs);

                control.SelectAllWindows();
                Assert.Equal(IDs(group.WindowSets[0], group.WindowSets[1]), picked.WindowIDs);
                Assert.Same(units, tree.SelectedNode);
                Assert.Equal(UnitAndPricingInitiatingControls.None, picked.From);
            }
        }

        [Fact]
        public void TheDrawingsSelectionIsTakenWholeForTheQuestionListAndByItsLatestPickForTheQuestionTree()
        {
            IDataAccess da = new Mock<IAppDataAccess>().Object;
            WindowGroup group = Group(da, 1, 1);
            Guid first = group.WindowSets[0].Windows[0].ID, second = group.WindowSets[1].Windows[0].ID;
            foreach (bool multiSelect in new[] { true, false })
            {
                Picked picked = new Picked();
                using (UnitAndPricingControl control = Control(group, multiSelect, picked))
                {
                    control.SetSelectedImages(new List<Guid> { first, second }, second);

                    Assert.Equal(multiSelect ? new[] { first, second } : new[] { second }, picked.WindowIDs);
                    Assert.Equal(multiSelect ? 2 : 1, picked.WindowSets.Count);
                }
            }
        }

        [Fact]
        public void TheFirstWindowsetWithAnOpenDimensionIsSelectedAndNoneWhenAllAreAnswered()
        {
            IDataAccess da = new Mock<IAppDataAccess>().Object;
            WindowGroup group = Group(da, 1, 1);
            foreach (AWindowset ws in group.WindowSets)
            {
                Dimension width = new Dimension("Width", MeasurementTypes.Width, QuestionTypes.Numeric);
                width.Visible = true;
                width.Value = ws == group.WindowSets[0] ? 36 : -1;
                ws.Dimensions.Add(width);
            }
            Picked picked = new Picked();
            using (UnitAndPricingControl control = Control(group, true, picked))
            {
                Assert.True(control.SelectFirstWindowSetThatNeedsDimensions());
                Assert.Same(group.WindowSets[1], Assert.Single(picked.WindowSets));

                group.WindowSets[1].Dimensions[0].Value = 48;
                picked.WindowSets = null;
                Assert.False(control.SelectFirstWindowSetThatNeedsDimensions());
                Assert.Null(picked.WindowSets);
            }
        }
    }
}
