/*
 * Shows one SimpleRule for viewing and editing inside a RuleDetailsControl and decides how the
 * dialog ends. Assigning SourceRule loads the rule into the control and shows the Custom Functions
 * button only for certain rule types. Save first validates, then writes the control's values back
 * into that same rule object and closes with OK, or with Cancel if writing failed. Cancel closes
 * without saving, and a caller-supplied table lookup editor can be opened from inside the control.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls;

namespace WeltaRiaEditor.RuleBuilder.UI.Forms
{
    /// <summary>
    /// A form that allows a user to view and edit a rule
    /// </summary>
    public partial class RuleDetailsForm : Form
    {
        /// <summary>
        /// Prepares a new instance of the form
        /// </summary>
        public RuleDetailsForm()
        {
            InitializeComponent();

            // Left null until the caller supplies a form; while it is null, the control's add/edit
            // table lookup request is ignored.
            this.AddEditTableLookup = null;

            this.Padding = new Padding(5);
        }

        /// <summary>
        /// Gets the Form instance used to add/edit table lookups
        /// </summary>
        public System.Windows.Forms.Form AddEditTableLookup { get; set; }

        /// <summary>
        /// Gets and sets the rule that is loaded in the form
        /// </summary>
        public SimpleRule SourceRule
        {
            get { return this.oSourceRule; }
            set
            {
                // Reassigning the rule already held does nothing, so the control is not reloaded
                // and unsaved edits in it survive.
                if (this.oSourceRule != value)
                {
                    this.oSourceRule = value;

                    this.OnSourceRuleChanged();
                }
            }
        }
        /// <summary>
        /// Triggers when the SourceRule property changes
        /// </summary>
        protected virtual void OnSourceRuleChanged()
        {
            // Passed by ref, so LoadRuleDetails may fill it or replace it; its ErrorMessages are
            // joined one per line in the message box.
            RuleDetailLoadErrorManager oErrorManager = new RuleDetailLoadErrorManager();

            // A failed load still leaves the form open with whatever was loaded; the user is only
            // warned.
            if (!this.oRuleDetailsControl.LoadRuleDetails(this.SourceRule, ref oErrorManager))
            {
                MessageBox.Show("An error occured while loading the rule details.  The loaded data may be incomplete or incorrect.\r\n\r\nDetails:\r\n" + string.Join("\r\n", oErrorManager.ErrorMessages), "Load Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            // show the custom functions button if this is a pricing, validation, eligibility, or automatic field rule
            bool bShowCustomFunctions = false;

            // With no rule the switch is skipped and the button stays hidden.
            if (this.SourceRule != null)
            {
                switch (this.SourceRule.RuleType)
                {
                    case SimpleRuleTypes.PricingProperty:
                    case SimpleRuleTypes.PricingSection:
                    case SimpleRuleTypes.ValidationPricingProperty:
                    case SimpleRuleTypes.AutomaticField:
                    case SimpleRuleTypes.ValidationProductElement:
                    case SimpleRuleTypes.EligibilityChange:
                    case SimpleRuleTypes.AdvancedCalcs:
                    case SimpleRuleTypes.EligibilityTransactionDefault:
                    case SimpleRuleTypes.EvaluateRules:
                    case SimpleRuleTypes.DataWarehouse:
                    case SimpleRuleTypes.BuyUp:
                    case SimpleRuleTypes.Pasting:
                    case SimpleRuleTypes.CopySection:
                    case SimpleRuleTypes.Validation:
                    case SimpleRuleTypes.CPQModelToOracle:
                    case SimpleRuleTypes.HideField:
                    case SimpleRuleTypes.PersonalizeData:
                    case SimpleRuleTypes.OracleToCPQModel:
                    case SimpleRuleTypes.CPQModelToOracleForUpdateBOM:
                    case SimpleRuleTypes.TableLookupDuringCheckout:
                    case SimpleRuleTypes.CPQModelToOracleWeb:
                        bShowCustomFunctions = true;
                        break;
                }
            }

            // Also hides the button again when a rule of an unlisted type, or null, is assigned
            // later.
            this.btnCustomFunctions.Visible = bShowCustomFunctions;
        }

        private void btnSave_Click(object sender, EventArgs e)
        {
            RuleDetailValidationErrorManager oErrorManager = new RuleDetailValidationErrorManager();
            // A validation failure keeps the form open with no DialogResult set, so the user can
            // correct the rule and try again.
            if (!this.oRuleDetailsControl.AreRuleDetailsValid(this.SourceRule, ref oErrorManager))
            {
                MessageBox.Show("The current rule is invalid.  Please correct any errors before attempting to save.\r\n\r\nDetails:\r\n" + string.Join("\r\n", oErrorManager.ErrorMessages), "Invalid Rule", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            else
            {
                RuleDetailSaveErrorManager oSaveErrorManager = new RuleDetailSaveErrorManager();

                // Writes into the SourceRule object itself, so a failed save can leave that rule
                // partly changed even though the dialog reports Cancel.
                if (!this.oRuleDetailsControl.SaveDetailsToRule(this.SourceRule, ref oSaveErrorManager))
                {
                    MessageBox.Show("An error occured while saving the rule details.  The saved rule may be invalid.\r\n\r\nDetails:\r\n" + string.Join("\r\n", oSaveErrorManager.ErrorMessages), "Save Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.DialogResult = DialogResult.Cancel;
                }
                else
                {
                    this.DialogResult = DialogResult.OK;
                }

                this.Close();
            }
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void btnCustomFunctions_Click(object sender, EventArgs e)
        {
            int iContextID = 0;

            // Only a PricingRule supplies a context, its PriceBookID; every other rule type passes
            // 0.
            PricingRule oPR = this.oSourceRule as PricingRule;

            if (oPR != null)
                iContextID = oPR.PriceBookID;

            // oSourceRule is not null here because the button is only made visible while a rule of
            // a listed type is loaded.
            var frm = new UI.frmCustomFunctions(this.oSourceRule.RuleType, iContextID);
            frm.Icon = this.Icon;
            frm.ShowDialog(this);
            // Reloaded after the dialog closes so functions added or changed there appear in the
            // rule editor.
            this.oRuleDetailsControl.ReloadCustomFunctions();
        }

        private void oRuleDetailsControl_AddEditTableLookupClicked(object sender, EventArgs e)
        {
            if (this.AddEditTableLookup != null)
            {
                try
                {
                    // The wait cursor is restored in the finally block even if ShowDialog throws.
                    Cursor.Current = Cursors.WaitCursor;
                    this.AddEditTableLookup.ShowDialog(this);
                }
                finally
                {
                    Cursor.Current = Cursors.Default;
                }
            }
        }
    }
}
