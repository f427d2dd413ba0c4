/*
 * Builds a RuleListingControl inside a form without creating its handle and selects rule types
 * through its toolbar combo box. It checks which selectors each type shows and what a new rule
 * looks like. Pricing shows the price book selector; set-drawing-parameter-value shows the
 * parametric selector and creates a SetParameterValueDrawingRule. A drawing display rule, after
 * UpdateRuleDefaults, has ID -1, order 1 and a grille pattern target with pattern ID 0.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI;
using Xunit;

namespace Suite.Tests
{
    public class RuleListingTests
    {
        // The listing's handle is not created, so choosing a type starts no load from the database.
        private static RuleListingControl CreateListing(Form host, params SimpleRuleTypes[] types)
        {
            RuleListingControl listing = new RuleListingControl();
            host.Controls.Add(listing);
            foreach (SimpleRuleTypes type in types)
                listing.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>(type.ToString(), type));
            return listing;
        }

        private static void ChooseType(RuleListingControl listing, int index)
        {
            // Finds the tsRules toolbar anywhere inside the listing and sets the index of its
            // cbxRuleType item, as a user's pick would.
            ToolStrip toolbar = (ToolStrip)listing.Controls.Find("tsRules", true)[0];
            ((ToolStripComboBox)toolbar.Items["cbxRuleType"]).SelectedIndex = index;
        }

        [Fact]
        public void ANewRuleOfTheChosenTypeGetsItsDefaults_AndTheTypeShowsItsSelectors()
        {
            using (Form host = new Form())
            {
                RuleListingControl listing = CreateListing(host, SimpleRuleTypes.Pricing, SimpleRuleTypes.SetDrawingParameterValue, SimpleRuleTypes.DrawingDisplayByCustomAnswer);

                // a pricing type offers the price book, a parameter value type the parametric
                ChooseType(listing, 0);
                Assert.True(listing.ShowPriceBookSelection);
                Assert.False(listing.ShowDrawingParametricSelection);
                ChooseType(listing, 1);
                Assert.False(listing.ShowPriceBookSelection);
                Assert.True(listing.ShowDrawingParametricSelection);
                Assert.IsType<SetParameterValueDrawingRule>(listing.CreateNewRule());

                // a new drawing display rule is unsaved, last in order, and targets any grille pattern
                ChooseType(listing, 2);
                Assert.False(listing.ShowDrawingParametricSelection);
                SimpleRule rule = listing.CreateNewRule();
                listing.UpdateRuleDefaults(rule);
                Assert.Equal(-1, rule.ID);
                Assert.Equal(SimpleRuleTypes.DrawingDisplayByCustomAnswer, rule.RuleType);
                Assert.Equal(1f, rule.RuleOrder);
                Assert.Equal(SimpleRuleQuestionTypes.GrillePattern, rule.Target.Type);
                Assert.Equal(0, rule.Target.GrillePatternID);
            }
        }
    }
}
