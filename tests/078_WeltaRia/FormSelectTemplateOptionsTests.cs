using System.Windows.Forms;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class FormSelectTemplateOptionsTests
    {
        // A template's options are picked in a tree: checking a sub-option checks its option, unchecking an option
        // unchecks its sub-options, the template itself (not selectable) keeps its check, and OK writes the checks back.
        [Fact]
        public void CheckedOptionsAreWrittenBackOnOK()
        {
            var template = new TemplateInfo { QuoteName = "Kitchen", Selected = true, Selectable = false };
            var patio = new TemplateInfo { QuoteName = "Patio door" };
            var transom = new TemplateInfo { QuoteName = "Transom" };
            var shutters = new TemplateInfo { QuoteName = "Shutters" };
            patio.Options.Add(transom);
            template.Options.Add(patio);
            template.Options.Add(shutters);

            using (var form = new FormSelectTemplateOptions(template, null))
            {
                form.Show();
                var tree = (TreeView)form.Controls.Find("treeOptions", true)[0];
                TreeNode root = tree.Nodes[0];

                root.Nodes[0].Nodes[0].Checked = true;   // Transom: Patio door comes with it
                Assert.True(root.Nodes[0].Checked);
                root.Nodes[0].Checked = false;           // Patio door: Transom goes with it
                Assert.False(root.Nodes[0].Nodes[0].Checked);
                root.Nodes[0].Nodes[0].Checked = true;
                root.Nodes[1].Checked = true;            // Shutters
                root.Nodes[1].Checked = false;
                root.Checked = false;                    // the template itself keeps its check
                Assert.True(root.Checked);

                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.True(template.Selected);
                Assert.True(patio.Selected);
                Assert.True(transom.Selected);
                Assert.False(shutters.Selected);
            }
        }
    }
}
