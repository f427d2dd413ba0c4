using System.Windows.Forms;
using WeltaRiaEditor.DrawingDiscovery.UI;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using Xunit;

namespace Suite.Tests
{
    public class DrawingParametricRulesTests
    {
        [Fact]
        public void EachParameterOfAParametricListsItsParameterValueRules_AndAnAddedParameterIsListedToo()
        {
            DrawingParametric casement = new DrawingParametric { ID = 4, Name = "Casement" };
            casement.Parameters.Add(new DrawingParametricParameter { ID = 9, Name = "Sash Width" });
            casement.Parameters.Add(new DrawingParametricParameter { ID = 10, Name = "Sash Height" });
            using (Form host = new Form())
            {
                // the handles are not created, so the listings start no load from the database
                DrawingParametricParameterListingControl parameters = new DrawingParametricParameterListingControl();
                host.Controls.Add(parameters);
                parameters.DataContext = casement.Parameters;
                FlowLayoutPanel panel = (FlowLayoutPanel)parameters.Controls.Find("oFlowPanel", true)[0];
                Assert.Equal(2, panel.Controls.Count);

                DrawingParametricParameterControl height = (DrawingParametricParameterControl)panel.Controls[1];
                Assert.Same(casement.Parameters[1], height.DataContext);
                RuleListingControl rules = (RuleListingControl)height.Controls.Find("oRuleListing", true)[0];
                Assert.Equal(SimpleRuleTypes.SetDrawingParameterValue, rules.CurrentRuleType);
                Assert.IsType<SetParameterValueDrawingRule>(rules.CreateNewRule());

                casement.Parameters.Add(new DrawingParametricParameter { ID = 11, Name = "Mull Offset" });
                Assert.Equal(3, panel.Controls.Count);
                Assert.Same(casement.Parameters[2], ((DrawingParametricParameterControl)panel.Controls[2]).DataContext);
            }
        }
    }
}
