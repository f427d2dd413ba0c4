/*
 * A rule-detail control for a rule's Action part, built on a drop-down list bound to name and ID
 * pairs supplied by the host. The host fills AvailablePriceBookIDs first. LoadRuleDetails then
 * selects the rule's current book, AreRuleDetailsValid requires a selection, and SaveDetailsToRule
 * writes the chosen ID back. Load and Save work only on a PricingRule and report any other rule
 * through their error manager.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    /// <summary>
    /// The action of a price book rule: the price book the rule switches to (the pricing rule's
    /// TargetPriceBookID), chosen from the books its host lists.
    /// </summary>
    public class SwitchPriceBookControl : BaseControl
    {
        private readonly ComboBox cbxPriceBooks = new ComboBox();
        private readonly BindingList<KeyValuePair<string, int>> oAvailablePriceBookIDs = new BindingList<KeyValuePair<string, int>>();

        public SwitchPriceBookControl()
        {
            Label lblPriceBook = new Label { Text = "Price Book:", AutoSize = true, Dock = DockStyle.Left, Padding = new Padding(0, 4, 0, 0) };
            cbxPriceBooks.Dock = DockStyle.Top;
            // DropDownList blocks free typing, so SelectedValue is either one of the bound IDs or
            // null.
            cbxPriceBooks.DropDownStyle = ComboBoxStyle.DropDownList;
            cbxPriceBooks.DisplayMember = "Key";
            // With "Value" as the value member, SelectedValue yields each pair's int ID, which
            // Save unboxes.
            cbxPriceBooks.ValueMember = "Value";
            cbxPriceBooks.DataSource = oAvailablePriceBookIDs;
            Controls.Add(cbxPriceBooks);
            Controls.Add(lblPriceBook);
            Size = new System.Drawing.Size(535, 21);
        }

        public BindingList<KeyValuePair<string, int>> AvailablePriceBookIDs
        {
            get { return oAvailablePriceBookIDs; }
        }

        public override RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.Action; }
        }

        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            // A null value means no book is chosen; with an empty list this always fails.
            if (cbxPriceBooks.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a price book from the drop down.");
                return false;
            }
            return true;
        }

        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            PricingRule oRule = SourceRule as PricingRule;
            if (oRule == null)
            {
                LoadErrors.AddMessage("The rule type doesn't match a type the switch price book control expects.");
                return false;
            }
            // The lookup goes through the bound list, so it should be filled before this call for
            // the rule's book to be found.
            cbxPriceBooks.SelectedValue = oRule.TargetPriceBookID;
            return true;
        }

        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            PricingRule oRule = SourceRule as PricingRule;
            // Both failures share one test, so the same message is reported for a wrong rule type
            // and for a missing choice.
            if (oRule == null || cbxPriceBooks.SelectedValue == null)
            {
                SaveErrors.AddMessage("The switch price book control can only save a chosen price book to a pricing rule.");
                return false;
            }
            oRule.TargetPriceBookID = (int)cbxPriceBooks.SelectedValue;
            return true;
        }
    }
}
