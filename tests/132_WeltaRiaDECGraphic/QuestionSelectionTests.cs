/*
 * Builds a DecGraphicConfiguration over one windowset whose windows each hold a Glass group with a
 * Tint question. It then checks three parts of the graphic configurator's question selection:
 * HelperFunctions.AllUnitsSelected with one unit selected, the nodes QuestionGroupTreeControl
 * shows for one selected unit, and QuestionGroupPropListControl's state after a wrapping is
 * picked. Each unit gets a fresh Guid ID, and selections name units by these IDs.
 */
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
    /// <summary>
    /// The graphic configurator's question selection: whether an answer would cover every unit of a set, and the
    /// question tree a selection shows.
    /// </summary>
    public class QuestionSelectionTests
    {
        // A window whose one group "Glass" holds the question "Tint", visible or hidden.
        private static Window Unit(bool tintVisible)
        {
            // Each call makes a new question with a new ID, so units share names but not question
            // IDs.
            Question tint = new Question("Tint", QuestionTypes.MultiChoiceText) { BackendName = "Tint", QuestionID = Guid.NewGuid(), Visible = tintVisible };
            QuestionGroup glass = new QuestionGroup("Glass") { BackendName = "Glass" };
            glass.Questions.Add(tint);
            Window w = new Window { ID = Guid.NewGuid() };
            w.QuestionGroups.Add(glass);
            return w;
        }

        private static DecGraphicConfiguration Configure(params Window[] units)
        {
            IAppDataAccess da = new Mock<IAppDataAccess>().Object;
            WindowGroup group = new WindowGroup(da, null) { GrilleEngine = new clsGrilleEngine() };
            group.ParadigmPlusAppConfig = new ParadigmPlusAppConfig((string)null);
            Windowset ws = new Windowset(da);
            foreach (Window w in units)
            {
                ws.Windows.Add(w);
            }
            group.WindowSets.Add(ws);
            // Every argument but the group is null, false, zero or a default value.
            return new DecGraphicConfiguration(group, false, null, null, false, false, null, default(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus),
                0, false, 0, false, false, false, null, null, false, null);
        }

        [Fact]
        public void AnUnselectedUnitFurtherOnThatShowsTheQuestionMeansNotAllUnitsAreSelected()
        {
            // The middle unit hides Tint and the last one shows it; the selection names only the
            // first.
            Window selected = Unit(true), hidden = Unit(false), shown = Unit(true);
            HelperFunctions helper = new HelperFunctions(Configure(selected, hidden, shown));

            // A visible Tint on an unselected unit further on is enough to make the result false.
            Assert.False(helper.AllUnitsSelected(new List<Guid> { selected.ID }, selected.QuestionGroups[0].Questions[0], selected.QuestionGroups[0]));
        }

        [Fact]
        public void OneSelectedUnitShowsItsStartXAndFacingUnderTheirGroups()
        {
            Window unit = Unit(true);
            // Both show flags are set so that the tree lists StartX and Facing; 12 and Left are
            // the values the node texts read back.
            unit.ShowStartXInDec = true;
            unit.StartX = 12;
            unit.ShowFacing = true;
            unit.Facing = FacingTypes.Left;
            using (QuestionGroupTreeControl control = new QuestionGroupTreeControl())
            {
                control.Initialize(Configure(unit));
                control.SetSelectedWindows(new List<Guid> { unit.ID });

                TreeView tree = control.Controls.Find("treeViewQuestions", true).OfType<TreeView>().Single();
                TreeNode startX = tree.Nodes.Cast<TreeNode>().Single(n => n.Text == "StartX");
                TreeNode facing = tree.Nodes.Cast<TreeNode>().Single(n => n.Text == "Facing");
                // Each value sits one level below a top node named for it, in the form "Name:
                // value".
                Assert.Equal(new[] { "StartX: 12" }, startX.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
                Assert.Equal(new[] { "Facing: Left" }, facing.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray());
            }
        }
        [Fact]
        public void AWrappingPickedBeforeAnyUnitIsShownWithNoUnitsSelected()
        {
            DecGraphicConfiguration dec = Configure(Unit(true));
            Mock<MIREVELWrapping> wrapping = new Mock<MIREVELWrapping> { DefaultValue = DefaultValue.Mock };
            // The wrapping gets an empty question group list rather than a nested mock.
            wrapping.Setup(w => w.QuestionGroups).Returns(new QuestionGroupList());
            MullWindowGroups line = new MullWindowGroups();
            line.WrappingDLL = wrapping.Object;
            line.CommonDLL = new Mock<MIREVELCommon> { DefaultValue = DefaultValue.Mock }.Object;
            dec.WindowGroup.mullWindowGroups = new MullWindowGroupList { line };
            using (Form host = new Form())
            using (QuestionGroupPropListControl control = new QuestionGroupPropListControl())
            {
                host.Controls.Add(control);
                control.Initialize(dec, new ConfiguratorAppObject(AppDomain.CurrentDomain.BaseDirectory, dec.AppConfig, null));

                // No unit has been selected before the wrapping is picked.
                control.SetSelectedWrapping(line.ID);

                Assert.Equal(line.ID, control.SelectedWrapping);
                // Picking the wrapping records its line ID and leaves SelectedWindows empty.
                Assert.Empty(control.SelectedWindows);
            }
        }
    }
}
