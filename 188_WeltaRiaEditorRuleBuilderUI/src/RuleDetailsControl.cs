/*
 * Hosts a single TargetActionConditionRuleDetailsControl, created in InitializeComponent, and
 * hands rule loading, validation, saving and custom-function reloading straight to it. Setting
 * SourceRule pushes the rule into the inner control and then raises SourceRuleChanged. The inner
 * control's AddEditTableLookupClicked is raised again from this control. A shadow-copy field holds
 * either a blank SimpleRule or the source rule itself.
 */
using System;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls;

namespace WeltaRiaEditor.RuleBuilder.UI
{
	public partial class RuleDetailsControl : BaseControl
	{
		//*************************************************
		// Events
		public event System.EventHandler SourceRuleChanged;
		public event System.EventHandler ShadowCopySourceRuleChanged;
		public event System.EventHandler AddEditTableLookupClicked;

		//*************************************************
		// State Data
		private SimpleRule oSourceRule;
		public SimpleRule SourceRule
		{
			get { return oSourceRule; }
			set 
			{ 
				// Assigning the same rule reference again does nothing and raises no event.
				if(oSourceRule != value)
				{
					oSourceRule = value;
					this.OnSourceRuleChanged();
				}
			}
		}

		// this is used to store temporary, unsaved information
		private SimpleRule oSourceRuleShadowCopy;
		public SimpleRule SourceRuleShadowCopy
		{
			get { return oSourceRuleShadowCopy; }
		}

		private bool bShadowCopySourceRule = false;
		/// <summary>
		/// The setter only stores the flag; the shadow copy changes only when
		/// OnShadowCopySourceRuleChanged runs.
		/// </summary>
		public bool ShadowCopySourceRule
		{
			get { return bShadowCopySourceRule; }
			set 
			{ 
				if(bShadowCopySourceRule != value)
				{
					bShadowCopySourceRule = value;
				}
			}
		}

		//*************************************************
		// Constructors
		public RuleDetailsControl()
		{
			InitializeComponent();
		}

        public override void ReloadCustomFunctions()
        {
            this.oTargetActionConditionRuleDetailsControl.ReloadCustomFunctions();
        }

		public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
		{
			return this.oTargetActionConditionRuleDetailsControl.AreRuleDetailsValid(SourceRule, ref ValidationErrors);
		}

		public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
		{
			return this.oTargetActionConditionRuleDetailsControl.LoadRuleDetails(SourceRule, ref LoadErrors);
		}

		public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
		{
			return this.oTargetActionConditionRuleDetailsControl.SaveDetailsToRule(SourceRule, ref SaveErrors);
		}

		protected virtual void OnSourceRuleChanged()
		{
            // The inner control gets the rule before SourceRuleChanged handlers run, so they see
            // it already updated.
            this.oTargetActionConditionRuleDetailsControl.SourceRule = this.SourceRule;
			if(this.SourceRuleChanged != null)
				this.SourceRuleChanged(this, new System.EventArgs());
		}

		protected virtual void OnShadowCopySourceRuleChanged()
		{
			// When enabled, the shadow copy becomes a new, empty SimpleRule. Otherwise it is the
			// same object as SourceRule, so changes made through it land on the source.
			if(this.ShadowCopySourceRule)
				this.oSourceRuleShadowCopy = new SimpleRule();
			else
				this.oSourceRuleShadowCopy = this.SourceRule;

			if(this.ShadowCopySourceRuleChanged != null)
				this.ShadowCopySourceRuleChanged (this, new System.EventArgs());
		}

		protected virtual void OnAddEditTableLookupClicked()
		{
            if (this.AddEditTableLookupClicked != null)
                this.AddEditTableLookupClicked(this, new System.EventArgs());
		}

        private void oTargetActionConditionRuleDetailsControl_AddEditTableLookupClicked(object sender, EventArgs e)
        {
            // Re-raises with this control as the sender, not the inner control.
            this.OnAddEditTableLookupClicked();
        }
    }
}
