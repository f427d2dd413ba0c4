/*
 * Checks DrawingParametricParameterListingControl. For each parameter in the list given as
 * DataContext, it puts a DrawingParametricParameterControl into its flow panel, and each of these
 * has a rule listing set to parameter value rules. It also follows parameters added later to the
 * list it currently shows. The second test switches lists back and forth to show that only the
 * list shown last adds controls, and that each addition adds exactly one.
 */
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
                // One control per parameter, in list order.
                Assert.Equal(2, panel.Controls.Count);

                DrawingParametricParameterControl height = (DrawingParametricParameterControl)panel.Controls[1];
                Assert.Same(casement.Parameters[1], height.DataContext);
                RuleListingControl rules = (RuleListingControl)height.Controls.Find("oRuleListing", true)[0];
                // A parameter control's rule listing starts on the parameter value rule type, and
                // a new rule made from it is a SetParameterValueDrawingRule.
                Assert.Equal(SimpleRuleTypes.SetDrawingParameterValue, rules.CurrentRuleType);
                Assert.IsType<SetParameterValueDrawingRule>(rules.CreateNewRule());

                // Adding to the bound list adds a control without DataContext being set again, so
                // the listing follows changes to the list itself.
                casement.Parameters.Add(new DrawingParametricParameter { ID = 11, Name = "Mull Offset" });
                Assert.Equal(3, panel.Controls.Count);
                Assert.Same(casement.Parameters[2], ((DrawingParametricParameterControl)panel.Controls[2]).DataContext);
            }
        }

        [Fact]
        public void AParametricShownAgainListsAnAddedParameterOnce_AndOneNoLongerShownAddsNone()
        {
            DrawingParametric casement = new DrawingParametric { ID = 4, Name = "Casement" };
            casement.Parameters.Add(new DrawingParametricParameter { ID = 9, Name = "Sash Width" });
            DrawingParametric awning = new DrawingParametric { ID = 5, Name = "Awning" };
            awning.Parameters.Add(new DrawingParametricParameter { ID = 12, Name = "Vent Height" });
            using (Form host = new Form())
            {
                DrawingParametricParameterListingControl parameters = new DrawingParametricParameterListingControl();
                host.Controls.Add(parameters);
                // Casement, then awning, then casement again. If an earlier binding were still
                // followed, casement's addition would show more than once or awning's would show
                // at all.
                parameters.DataContext = casement.Parameters;
                parameters.DataContext = awning.Parameters;
                parameters.DataContext = casement.Parameters;
                FlowLayoutPanel panel = (FlowLayoutPanel)parameters.Controls.Find("oFlowPanel", true)[0];

                casement.Parameters.Add(new DrawingParametricParameter { ID = 10, Name = "Sash Height" });
                // Casement's new parameter adds exactly one control: 1 + 1 = 2.
                Assert.Equal(2, panel.Controls.Count);

                awning.Parameters.Add(new DrawingParametricParameter { ID = 13, Name = "Vent Width" });
                // Awning's list is no longer shown, so its addition leaves the count at 2.
                Assert.Equal(2, panel.Controls.Count);
                Assert.Same(casement.Parameters[1], ((DrawingParametricParameterControl)panel.Controls[1]).DataContext);
            }
        }
    }
}
