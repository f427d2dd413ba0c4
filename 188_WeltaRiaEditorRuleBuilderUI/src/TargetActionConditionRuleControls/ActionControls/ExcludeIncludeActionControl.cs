/*
 * Lets the user choose whether a rule excludes its target or adds it back in, mapping the two
 * radio buttons to SRActions.Exclude and SRActions.Include. LoadRuleDetails checks the button that
 * matches the rule's action, AreRuleDetailsValid requires one of them to be checked, and
 * SaveDetailsToRule writes the choice back to the rule. Each change of either button raises
 * ExcludeIncludeTypeChanged.
 */
using System;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
	public partial class ExcludeIncludeActionControl : BaseControl
	{
        #region events
        /// <summary>
        /// Raised from both buttons' CheckedChanged handlers, so switching from one option to the
        /// other fires it twice: once for the button losing its check and once for the button
        /// gaining it.
        /// </summary>
        public event EventHandler ExcludeIncludeTypeChanged;
        #endregion

        #region constructors
        public ExcludeIncludeActionControl()
		{
			InitializeComponent();
		}
		#endregion

		#region Functions
		/// <summary>
		/// The type of rule control that this control represents.
		/// </summary>
		public override RuleDetailControlTypes Type
		{
			get { return RuleDetailControlTypes.Action; }
        }

        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bReturn = true;

            // Neither button is checked when the control is created, so a new rule fails here
            // until the user picks one. Both buttons share a panel, so at most one can be checked.
            if (!radAdd.Checked && !radRemove.Checked)
            {
                ValidationErrors.AddMessage("Need to select either Add or Remove as an option.");
                bReturn = false;
            }

            return bReturn;
        }

		/// <summary>
		/// Selects the option that matches the action of the rule.
		/// </summary>
		/// <returns>Returns true if the load was successful; false otherwise.</returns>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
		{
			bool bReturn = true;
			// Setting Checked here also raises ExcludeIncludeTypeChanged through the
			// CheckedChanged handlers.
			switch (SourceRule.Action)
            {
                case SRActions.Include:
                    radAdd.Checked = true;
                    break;
                case SRActions.Exclude:
                    radRemove.Checked = true;
                    break;
				// Any action other than Include or Exclude leaves both buttons as they were and
				// reports a load error.
				default:
                    bReturn = false;
				    LoadErrors.AddMessage("Action for loaded rule is not recognized by the Exclude/Include action control.");
					break;
			}
			return bReturn;
		}

        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool bReturn = true;
            
            // If neither button is checked, Action is left unchanged and the method still returns
            // true; only AreRuleDetailsValid reports that case.
            if (radRemove.Checked)
            {
               SourceRule.Action = SRActions.Exclude;
            }
            else if (radAdd.Checked)
            {
                SourceRule.Action = SRActions.Include;
            }

            return bReturn;
        }

        protected virtual void OnExcludeIncludeTypeChanged()
        {
            if (ExcludeIncludeTypeChanged != null)
            {
                ExcludeIncludeTypeChanged(this, new EventArgs());
            }
        }
		#endregion

        #region control event handlers
        private void radRemove_CheckedChanged(object sender, EventArgs e)
        {
            OnExcludeIncludeTypeChanged();
        }

        private void radAdd_CheckedChanged(object sender, EventArgs e)
        {
            OnExcludeIncludeTypeChanged();
        }
        #endregion
    }
}
