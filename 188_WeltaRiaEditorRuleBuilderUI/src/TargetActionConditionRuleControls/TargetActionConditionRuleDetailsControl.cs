/*
 * Edits one simple rule by showing, for its rule type, one matching target editor, one action
 * editor and the shared condition editor, all of which the designer creates hidden.
 * LoadRuleDetails stores the rule, calls UpdateDetailVisibility to hide every editor, refill the
 * chosen editors' option lists and toggle the three group boxes, and then asks each chosen editor
 * to load its part of the rule. AreRuleDetailsValid and SaveDetailsToRule rebuild the same
 * per-type list of editors and run each one in turn, tagging errors with a prefix for the editor's
 * kind. While the user edits, handlers for question, answer, drawing parameter, filter type and
 * lookup events keep the dependent lists and group visibility in step. The question handlers and
 * the parameter handler read the stored SourceRule, so LoadRuleDetails must run before the user
 * can raise them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

//PK Namespaces
using PKCore = WeltaRiaEditor.TemplatesLogicCore;
using PKRules = WeltaRiaEditor.PKScriptGenerator;


namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls
{
    #region Class:  TargetActionConditionRuleDetailsControl
    /// <summary>
    /// Simple rule details control displaying a single rule type
    /// </summary>
    public partial class TargetActionConditionRuleDetailsControl : BaseControl
    {
        #region Class Constructor(s)
        /// <summary>
        /// Class constructor
        /// </summary>
        public TargetActionConditionRuleDetailsControl()
        {
            // The designer code builds every target, action and condition editor inside the group
            // boxes with Visible = false. It also wires the question, answer, drawing parameter,
            // filter type and lookup events to the handlers below. Nothing inside the groups shows
            // until UpdateDetailVisibility runs for a rule.
            InitializeComponent();
        }
        #endregion

        #region Event Handler(s)
        /// <summary>
        /// Property changed event handler
        /// </summary>
        public event EventHandler SourceRuleChanged;
        /// <summary>
        /// Property changed event handler
        /// </summary>
        public event EventHandler ShowTargetOptionsChanged;
        /// <summary>
        /// Property changed event handler
        /// </summary>
        public event EventHandler ShowActionOptionsChanged;
        /// <summary>
        /// Property changed event handler
        /// </summary>
        public event EventHandler ShowConditionOptionsChanged;
        /// <summary>
        /// Event raised when the user clicks the AddEditTableLookupButton;
        /// </summary>
        public event EventHandler AddEditTableLookupClicked;
        #endregion

        #region Class Member(s)
        /// <summary>
        /// Simple rule object being managed by the control
        /// </summary>
        private PKRules.SimpleRule m_oSourceRule;
        /// <summary>
        /// Show Target options boolean value
        /// </summary>
        private bool m_bShowTargetOptions = true;
        /// <summary>
        /// Show Action optiosn boolean value
        /// </summary>
        private bool m_bShowActionOptions = true;
        /// <summary>
        /// Show condition options boolean value
        /// </summary>
        private bool m_bShowConditionOptions = true;
        #endregion

        #region Class Properties

        /// <summary>
        /// Property - The simple rule object reference being managed by the control
        /// </summary>
        public PKRules.SimpleRule SourceRule
        {
            get
            {
                return m_oSourceRule;
            }
            set
            {
                // Only a rule that differs from the current one does anything, so assigning the
                // same rule again raises no SourceRuleChanged and never subscribes twice. The old
                // rule is unsubscribed before the field is replaced, and the new rule is
                // subscribed only when its type is SetDrawingParameterValue, the one type cast to
                // SetParameterValueDrawingRule. Without the unsubscribe step, a rule no longer
                // shown could still push its parameter into the value editor.
                if (m_oSourceRule != value)
                {
                    //Remove old event handler.
                    if (m_oSourceRule != null && m_oSourceRule.RuleType == PKRules.SimpleRuleTypes.SetDrawingParameterValue)
                    {
                        ((PKRules.SetParameterValueDrawingRule)m_oSourceRule).ParameterChanged -= new EventHandler(TargetActionConditionRuleDetailsControl_ParameterChanged);
                    }

                    //Set new control data source.
                    m_oSourceRule = value;

                    //Add new event handler.
                    if (m_oSourceRule != null && m_oSourceRule.RuleType == PKRules.SimpleRuleTypes.SetDrawingParameterValue)
                    {
                        ((PKRules.SetParameterValueDrawingRule)m_oSourceRule).ParameterChanged += new EventHandler(TargetActionConditionRuleDetailsControl_ParameterChanged);
                    }

                    //Raise update event.
                    OnSourceRuleChanged();
                }
            }
        }

        /// <summary>
        /// Property - Boolean indicating if the Target information frame is visible
        /// </summary>
        [DefaultValue(true)]
        public bool ShowTargetOptions
        {
            get
            {
                return m_bShowTargetOptions;
            }
            set
            {
                // Assigning the current value does nothing. A real change stores the flag first,
                // because OnShowTargetOptionsChanged reads it back through the property to show or
                // hide gbTarget.
                if (m_bShowTargetOptions != value)
                {
                    m_bShowTargetOptions = value;
                    OnShowTargetOptionsChanged();
                }
            }
        }

        /// <summary>
        /// Property - Boolean indicating if the Action information frame is visible
        /// </summary>
        [DefaultValue(true)]
        public bool ShowActionOptions
        {
            get
            {
                return m_bShowActionOptions;
            }
            set
            {
                // As with ShowTargetOptions, the field must be stored before
                // OnShowActionOptionsChanged reads it back to set gbAction's visibility.
                if (m_bShowActionOptions != value)
                {
                    m_bShowActionOptions = value;
                    OnShowActionOptionsChanged();
                }
            }
        }

        /// <summary>
        /// Property - Boolean indicating if the Condition information frame is visible
        /// </summary>
        [DefaultValue(true)]
        public bool ShowConditionOptions
        {
            get
            {
                return m_bShowConditionOptions;
            }
            set
            {
                // As with the other two flags, the field must be stored before
                // OnShowConditionOptionsChanged reads it back to set gbCondition's visibility.
                if (m_bShowConditionOptions != value)
                {
                    m_bShowConditionOptions = value;
                    OnShowConditionOptionsChanged();
                }
            }
        }

        #endregion

        #region Class Method(s)
        /// <summary>
        /// Updates the visibility and enabled options of the Show/Hide/Enable/Disable action control
        /// based on the selected question and answer.
        /// </summary>
        private void UpdateFilteringOptions()
        {

            // Enabled options are offered only when a question is chosen but no answer is. For
            // example, a question value of length 2 with an answer of length 0 turns on both
            // option sets. An answer of length 1, or a question value of length 0, leaves only the
            // visibility options. Visibility options are set to true in both branches.
            KeyValuePair<string, string> SelectedQuestion = this.oQnATargetControl.SelectedQuestion;
            if ((SelectedQuestion.Value.Length > 0) && (this.oQnATargetControl.SelectedAnswer.Value.Length <= 0))
            {
                this.oShowEnableHideDisableActionControl.ShowVisibilityOptions = true;
                this.oShowEnableHideDisableActionControl.ShowEnabledOptions = true;
            }
            else
            {
                this.oShowEnableHideDisableActionControl.ShowVisibilityOptions = true;
                this.oShowEnableHideDisableActionControl.ShowEnabledOptions = false;
            }
        }

        /// <summary>
        /// Method called programmatically to execute custom functions based on the rule detail type
        /// </summary>
        public override void ReloadCustomFunctions()
        {
            // With no rule loaded, no editor has been set up for a type, so there is nothing to
            // reload.
            if (SourceRule == null)
            {
                return;
            }

            // The condition editor is reloaded for every rule type. Below, only the matching
            // action editor is reloaded. Types with no case here, such as WindowTransform or the
            // BOM include/exclude types, reload nothing more.
            oStandardConditionControl.ReloadCustomFunctions();

            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.ShowHide:
                case PKRules.SimpleRuleTypes.EnableDisable:
                case PKRules.SimpleRuleTypes.ResetAnswer:
                case PKRules.SimpleRuleTypes.ShowHideGrid:
                    // These four types share the show/enable/hide/disable action editor, the same
                    // grouping UpdateDetailVisibility uses when it shows that editor.
                    oShowEnableHideDisableActionControl.ReloadCustomFunctions();
                    break;
                case PKRules.SimpleRuleTypes.BOMValue:
                case PKRules.SimpleRuleTypes.BOMVirtualLookup:
                case PKRules.SimpleRuleTypes.BOMVarianceValue:
                case PKRules.SimpleRuleTypes.BOMOtherValue:
                case PKRules.SimpleRuleTypes.BOMInstructionValue:
                case PKRules.SimpleRuleTypes.BOMTotalAssemblyValue:
                case PKRules.SimpleRuleTypes.BOMRoutingCodeValue:
                case PKRules.SimpleRuleTypes.BOMASIFunction:
                    // The BOM value-style types all use the BOM value action editor, matching the
                    // BOM value cases in the load, validate and save switches.
                    oBOMValueActionControl.ReloadCustomFunctions();
                    break;
                case PKRules.SimpleRuleTypes.Pricing:
                    // Pricing rules reload only the pricing value action editor, which
                    // UpdateDetailVisibility initialized with the rule's price book.
                    oPricingValueActionControl.ReloadCustomFunctions();
                    break;
            }
        }


        /// <summary>
        /// Method called programmatically to verify the details of a given rule.
        /// </summary>
        /// <param name="SourceRule">Parent rule to load the details from.</param>
        /// <param name="ValidationErrors">Reference to the validation error manager used to report errors back to the caller.</param>
        /// <returns>Boolean indicating if the validation was successful or not</returns>
        public override bool AreRuleDetailsValid(PKRules.SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            // bRtn starts true and can only become false, so one failing editor makes the whole
            // result false. Later editors still run and add their own errors.
            bool bRtn = true;
            // For each rule type, this list matches the ones built in LoadRuleDetails and
            // SaveDetailsToRule, except that the target editor is dropped when a custom filter is
            // on.
            List<IRuleDetailControl> oControls = new List<IRuleDetailControl>();

            // The rule type picks the target and action editors. A type with no case adds neither,
            // so only the condition editor is checked.
            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.ShowHide:
                    // With a custom filter on, FilterTypeChanged hides the target group, so the
                    // question editor is left out and reports nothing. EnableDisable, ResetAnswer
                    // and ShowHideGrid make the same check.
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oQnATargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                // Only the question/answer target is checked here. These types' action group is
                // hidden by UpdateDetailVisibility, so they have no action editor to check.
                case PKRules.SimpleRuleTypes.DisplayMessage:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.EnableDisable:
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oQnATargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.OpenLink:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ResetAnswer:
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oQnATargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.Chain:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ShowHideGrid:
                    // The grid show/hide rule checks the grille target editor instead of the
                    // question editor, again only when no custom filter is chosen.
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(this.oGrilleTargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                // Label and tip changes are checked through the grille target editor alone. Like
                // DisplayMessage, they have no action editor.
                case PKRules.SimpleRuleTypes.ChangeLabel:
                    oControls.Add(this.oGrilleTargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ChangeTip:
                    oControls.Add(this.oGrilleTargetControl);
                    break;
                // WindowTransform, SwitchDrawingParametric and SwitchPriceBook have their target
                // group hidden by UpdateDetailVisibility, so only their action editor is checked.
                case PKRules.SimpleRuleTypes.WindowTransform:
                    oControls.Add(oTransformActionControl);
                    break;
                case PKRules.SimpleRuleTypes.SwitchDrawingParametric:
                    oControls.Add(oSwitchDrawingParametricControl);
                    break;
                // Drawing parameter rules check both the parameter chosen in the target editor and
                // the value editor that is bound to that parameter.
                case PKRules.SimpleRuleTypes.SetDrawingParameterValue:
                    oControls.Add(oDrawingParamterTargetControl);
                    oControls.Add(oDrawingParameterValueActionControl);
                    break;
                // Pricing rules pair the pricing modifier target with the pricing value action
                // editor. Both were filled from the rule's price book during load.
                case PKRules.SimpleRuleTypes.Pricing:
                    oControls.Add(oPricingModifierTargetControl);
                    oControls.Add(oPricingValueActionControl);
                    break;
                case PKRules.SimpleRuleTypes.SwitchPriceBook:
                    oControls.Add(oSwitchPriceBookControl);
                    break;
                // Each include/exclude type pairs the BOM target editor with the include/exclude
                // action editor.
                case PKRules.SimpleRuleTypes.BOMExcludeAssembly:
                case PKRules.SimpleRuleTypes.BOMIncludeAssembly:
                case PKRules.SimpleRuleTypes.BOMExcludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMIncludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMExcludePart:
                case PKRules.SimpleRuleTypes.BOMIncludePart:
                case PKRules.SimpleRuleTypes.BOMExcludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMExcludePartInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludePartInstruction:
                    oControls.Add(oBOMTargetControl);
                    oControls.Add(oExcludeIncludeActionControl);
                    break;
                // Each BOM value-style type pairs the BOM target editor with the BOM value action
                // editor.
                case PKRules.SimpleRuleTypes.BOMValue:
                case PKRules.SimpleRuleTypes.BOMVirtualLookup:
                case PKRules.SimpleRuleTypes.BOMOtherValue:
                case PKRules.SimpleRuleTypes.BOMInstructionValue:
                case PKRules.SimpleRuleTypes.BOMTotalAssemblyValue:
                case PKRules.SimpleRuleTypes.BOMRoutingCodeValue:
                case PKRules.SimpleRuleTypes.BOMASIFunction:
                case PKRules.SimpleRuleTypes.BOMVarianceValue:
                    oControls.Add(oBOMTargetControl);
                    oControls.Add(oBOMValueActionControl);
                    break;
            }

            // The condition editor is appended after the switch. It is therefore checked for every
            // type, including types no case lists, and always last.
            oControls.Add(oStandardConditionControl);


            foreach (IRuleDetailControl oControl in oControls)
            {
                // The prefix is set before each editor runs, so every message that editor adds
                // carries its kind. For example, a failing target and a failing condition yield
                // messages starting "Target Error:" and then "Condition Error:". Any value outside
                // the four named cases leaves the previous editor's prefix in place.
                switch (oControl.Type)
                {
                    case RuleDetailControlTypes.Action:
                        ValidationErrors.MessagePrefix = "Action Error:  ";
                        break;
                    case RuleDetailControlTypes.Condition:
                        ValidationErrors.MessagePrefix = "Condition Error:  ";
                        break;
                    case RuleDetailControlTypes.Target:
                        ValidationErrors.MessagePrefix = "Target Error:  ";
                        break;
                    case RuleDetailControlTypes.NotSpecified:
                        ValidationErrors.MessagePrefix = "Unknown Error:  ";
                        break;
                    default:
                        break;
                }

                // The same manager is passed by ref to each editor, so all of them report into the
                // one object the caller supplied.
                if (!oControl.AreRuleDetailsValid(SourceRule, ref ValidationErrors))
                {
                    bRtn = false;
                }
            }

            return bRtn;
        }


        /// <summary>
        /// Method called programmatically to load the details of a given rule.
        /// </summary>
        /// <param name="SourceRule">Parent rule to load the details from.</param>
        /// <param name="LoadErrors">Reference to the load error manager used to report errors back to the caller.</param>
        /// <returns>Boolean indicating if the load was successful or not</returns>
        public override bool LoadRuleDetails(PKRules.SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            // Like validation, bRtn only moves from true to false, and the loop below never stops
            // early.
            bool bRtn = true;
            // Storing through the property rather than the field subscribes ParameterChanged for
            // drawing parameter rules. It also raises SourceRuleChanged before any editor is set
            // up.
            this.SourceRule = SourceRule;

            // The option lists are rebuilt before any editor loads, so the editors load against
            // lists filled for this rule type, not lists left from a previous rule.
            UpdateDetailVisibility(SourceRule);

            // The custom-filter state is read only after the editors load, further below. The
            // target editor is therefore loaded for the show/hide-style types regardless of the
            // filter, unlike in validate and save.
            List<IRuleDetailControl> oControls = new List<IRuleDetailControl>();

            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.ShowHide:
                    oControls.Add(oQnATargetControl);
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.DisplayMessage:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.EnableDisable:
                    oControls.Add(oQnATargetControl);
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.OpenLink:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ResetAnswer:
                    oControls.Add(oQnATargetControl);
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.Chain:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ShowHideGrid:
                    oControls.Add(oGrilleTargetControl);
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.ChangeLabel:
                    oControls.Add(oGrilleTargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ChangeTip:
                    oControls.Add(oGrilleTargetControl);
                    break;
                case PKRules.SimpleRuleTypes.WindowTransform:
                    oControls.Add(oTransformActionControl);
                    break;
                case PKRules.SimpleRuleTypes.SwitchDrawingParametric:
                    oControls.Add(oSwitchDrawingParametricControl);
                    break;
                case PKRules.SimpleRuleTypes.SetDrawingParameterValue:
                    oControls.Add(oDrawingParamterTargetControl);
                    oControls.Add(oDrawingParameterValueActionControl);
                    break;
                case PKRules.SimpleRuleTypes.Pricing:
                    oControls.Add(oPricingModifierTargetControl);
                    oControls.Add(oPricingValueActionControl);
                    break;
                case PKRules.SimpleRuleTypes.SwitchPriceBook:
                    oControls.Add(oSwitchPriceBookControl);
                    break;
                case PKRules.SimpleRuleTypes.BOMExcludeAssembly:
                case PKRules.SimpleRuleTypes.BOMIncludeAssembly:
                case PKRules.SimpleRuleTypes.BOMExcludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMIncludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMExcludePart:
                case PKRules.SimpleRuleTypes.BOMIncludePart:
                case PKRules.SimpleRuleTypes.BOMExcludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMExcludePartInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludePartInstruction:
                    oControls.Add(oBOMTargetControl);
                    oControls.Add(oExcludeIncludeActionControl);
                    break;
                case PKRules.SimpleRuleTypes.BOMValue:
                case PKRules.SimpleRuleTypes.BOMVirtualLookup:
                case PKRules.SimpleRuleTypes.BOMOtherValue:
                case PKRules.SimpleRuleTypes.BOMInstructionValue:
                case PKRules.SimpleRuleTypes.BOMTotalAssemblyValue:
                case PKRules.SimpleRuleTypes.BOMRoutingCodeValue:
                case PKRules.SimpleRuleTypes.BOMASIFunction:
                case PKRules.SimpleRuleTypes.BOMVarianceValue:
                    oControls.Add(oBOMTargetControl);
                    oControls.Add(oBOMValueActionControl);
                    break;
            }

            // The condition editor loads last, for every rule type.
            oControls.Add(oStandardConditionControl);

            // Each editor gets the prefix for its kind before it loads, so its load errors are
            // tagged the same way as validation errors.
            foreach (IRuleDetailControl oControl in oControls)
            {
                switch (oControl.Type)
                {
                    case RuleDetailControlTypes.Action:
                        LoadErrors.MessagePrefix = "Action Error:  ";
                        break;
                    case RuleDetailControlTypes.Condition:
                        LoadErrors.MessagePrefix = "Condition Error:  ";
                        break;
                    case RuleDetailControlTypes.Target:
                        LoadErrors.MessagePrefix = "Target Error:  ";
                        break;
                    case RuleDetailControlTypes.NotSpecified:
                        LoadErrors.MessagePrefix = "Unknown Error:  ";
                        break;
                    default:
                        break;
                }

                // A failed load clears bRtn, but the loop continues, so every editor still loads
                // and reports its errors.
                if (!oControl.LoadRuleDetails(SourceRule, ref LoadErrors))
                {
                    bRtn = false;
                }

                // After each editor loads, the show/hide-style rules sync the target group with
                // the action editor's custom filter. The action editor loads after the question or
                // grille target, so from that point on the value reflects the filter stored in the
                // rule. Other types leave the flag unchanged.
                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.ShowHide:
                    case PKRules.SimpleRuleTypes.EnableDisable:
                    case PKRules.SimpleRuleTypes.ResetAnswer:
                    case PKRules.SimpleRuleTypes.ShowHideGrid:
                        ShowTargetOptions = !oShowEnableHideDisableActionControl.CustomFilter;
                        break;
                    case PKRules.SimpleRuleTypes.DisplayMessage:
                    case PKRules.SimpleRuleTypes.OpenLink:
                    default:
                        break;
                }
            }

            return bRtn;

        }

        /// <summary>
        /// Method called programmatically to save the details of a given rule.
        /// </summary>
        /// <param name="SourceRule">Parent rule to load the details from.</param>
        /// <param name="SaveErrors">Reference to the save error manager used to report errors back to the caller.</param>
        /// <returns>Boolean indicating if the save was successful or not</returns>
        public override bool SaveDetailsToRule(PKRules.SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            // The editor list is built by the same per-type rules as in AreRuleDetailsValid, so
            // saving writes exactly the parts that were validated.
            bool bRtn = true;
            List<IRuleDetailControl> oControls = new List<IRuleDetailControl>();

            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.ShowHide:
                    // With a custom filter on, ShowHide sets the rule's Target to null instead of
                    // saving a question. EnableDisable, ResetAnswer and ShowHideGrid only skip
                    // their target editor, leaving whatever Target the rule already holds.
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oQnATargetControl);
                    }
                    else
                    {
                        SourceRule.Target = null;
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.DisplayMessage:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.EnableDisable:
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oQnATargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.OpenLink:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ResetAnswer:
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oQnATargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.Chain:
                    oControls.Add(oQnATargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ShowHideGrid:
                    if (!oShowEnableHideDisableActionControl.CustomFilter)
                    {
                        oControls.Add(oGrilleTargetControl);
                    }
                    oControls.Add(oShowEnableHideDisableActionControl);
                    break;
                case PKRules.SimpleRuleTypes.ChangeLabel:
                    oControls.Add(oGrilleTargetControl);
                    break;
                case PKRules.SimpleRuleTypes.ChangeTip:
                    oControls.Add(oGrilleTargetControl);
                    break;
                case PKRules.SimpleRuleTypes.WindowTransform:
                    oControls.Add(oTransformActionControl);
                    break;
                case PKRules.SimpleRuleTypes.SwitchDrawingParametric:
                    oControls.Add(oSwitchDrawingParametricControl);
                    break;
                case PKRules.SimpleRuleTypes.SetDrawingParameterValue:
                    oControls.Add(oDrawingParamterTargetControl);
                    oControls.Add(oDrawingParameterValueActionControl);
                    break;
                case PKRules.SimpleRuleTypes.Pricing:
                    oControls.Add(oPricingModifierTargetControl);
                    oControls.Add(oPricingValueActionControl);
                    break;
                case PKRules.SimpleRuleTypes.SwitchPriceBook:
                    oControls.Add(oSwitchPriceBookControl);
                    break;
                case PKRules.SimpleRuleTypes.BOMExcludeAssembly:
                case PKRules.SimpleRuleTypes.BOMIncludeAssembly:
                case PKRules.SimpleRuleTypes.BOMExcludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMIncludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMExcludePart:
                case PKRules.SimpleRuleTypes.BOMIncludePart:
                case PKRules.SimpleRuleTypes.BOMExcludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMExcludePartInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludePartInstruction:
                    oControls.Add(oBOMTargetControl);
                    oControls.Add(oExcludeIncludeActionControl);
                    break;
                case PKRules.SimpleRuleTypes.BOMValue:
                case PKRules.SimpleRuleTypes.BOMVirtualLookup:
                case PKRules.SimpleRuleTypes.BOMOtherValue:
                case PKRules.SimpleRuleTypes.BOMInstructionValue:
                case PKRules.SimpleRuleTypes.BOMTotalAssemblyValue:
                case PKRules.SimpleRuleTypes.BOMRoutingCodeValue:
                case PKRules.SimpleRuleTypes.BOMASIFunction:
                case PKRules.SimpleRuleTypes.BOMVarianceValue:
                    oControls.Add(oBOMTargetControl);
                    oControls.Add(oBOMValueActionControl);
                    break;
            }

            // The condition editor saves last, for every rule type.
            oControls.Add(oStandardConditionControl);


            foreach (IRuleDetailControl oControl in oControls)
            {
                // Save errors are tagged by editor kind in the same way as load and validation
                // errors.
                switch (oControl.Type)
                {
                    case RuleDetailControlTypes.Action:
                        SaveErrors.MessagePrefix = "Action Error:  ";
                        break;
                    case RuleDetailControlTypes.Condition:
                        SaveErrors.MessagePrefix = "Condition Error:  ";
                        break;
                    case RuleDetailControlTypes.Target:
                        SaveErrors.MessagePrefix = "Target Error:  ";
                        break;
                    case RuleDetailControlTypes.NotSpecified:
                        SaveErrors.MessagePrefix = "Unknown Error:  ";
                        break;
                    default:
                        break;
                }

                // A failure clears bRtn, but later editors still save, so a partly failed save can
                // leave some parts of the rule written.
                if (!oControl.SaveDetailsToRule(SourceRule, ref SaveErrors))
                {
                    bRtn = false;
                }
            }

            return bRtn;

        }

        /// <summary>
        /// Method called internally to update the visibility of elements in the detail view.
        /// </summary>
        /// <param name="SourceRule">Parent rule to load the details from.</param>
        private void UpdateDetailVisibility(PKRules.SimpleRule SourceRule)
        {
            // The three groups are reset to shown first. Each setter raises its Changed event only
            // when its flag actually flips. The branches below switch off the groups a type has no
            // use for.
            ShowTargetOptions = true;
            ShowActionOptions = true;
            ShowConditionOptions = true;

            // Every editor is hidden before the branches below turn on the ones the type needs, so
            // nothing shown for the previous rule stays visible.
            oBOMTargetControl.Visible = false;
            oPricingModifierTargetControl.Visible = false;
            oQnATargetControl.Visible = false;
            oGrilleTargetControl.Visible = false;
            oDrawingParamterTargetControl.Visible = false;


            oExcludeIncludeActionControl.Visible = false;
            oBOMValueActionControl.Visible = false;
            oPricingValueActionControl.Visible = false;
            oShowEnableHideDisableActionControl.Visible = false;
            oTransformActionControl.Visible = false;
            oSwitchPriceBookControl.Visible = false;
            oSwitchDrawingParametricControl.Visible = false;
            oDrawingParameterValueActionControl.Visible = false;

            oStandardConditionControl.Visible = false;

            // BOM rules are tested first, then pricing rules, and every other type falls through
            // to the simple-rule branch. Because this is an else-if chain, a rule that tested as
            // both BOM and pricing would take only the BOM path.
            if (PKCore.CoreRoutines.IsBOMRule(SourceRule))
            {
                #region BOMRule Setup
                oBOMTargetControl.Visible = true;
                // Each list is cleared before it is filled so entries from an earlier call don't
                // pile up. Assemblies are filled only for the assembly include/exclude types, and
                // the list stays empty for every other BOM type.
                oBOMTargetControl.AvailableAssemblies.Clear();
                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.BOMExcludeAssembly:
                    case PKRules.SimpleRuleTypes.BOMIncludeAssembly:
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMAssemblies())
                        {
                            oBOMTargetControl.AvailableAssemblies.Add(oPair);
                        }
                        break;
                }

                // Parts are listed for part include/exclude and for the value, virtual lookup,
                // variance and other value types. The instruction, total assembly, routing code,
                // function, occurrence and assembly types get an empty part list.
                oBOMTargetControl.AvailableParts.Clear();
                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.BOMExcludePart:
                    case PKRules.SimpleRuleTypes.BOMIncludePart:
                    case PKRules.SimpleRuleTypes.BOMValue:
                    case PKRules.SimpleRuleTypes.BOMVirtualLookup:
                    case PKRules.SimpleRuleTypes.BOMVarianceValue:
                    case PKRules.SimpleRuleTypes.BOMOtherValue:
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMParts())
                        {
                            oBOMTargetControl.AvailableParts.Add(oPair);
                        }
                        break;
                }

                // Assembly instructions, part instructions and routing codes are refilled for
                // every BOM type, whatever that type targets.
                oBOMTargetControl.AvailableAssemblyInstructions.Clear();
                foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMAssemblyInstructions())
                {
                    oBOMTargetControl.AvailableAssemblyInstructions.Add(oPair);
                }

                oBOMTargetControl.AvailablePartInstructions.Clear();
                foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMPartInstructions())
                {
                    oBOMTargetControl.AvailablePartInstructions.Add(oPair);
                }

                oBOMTargetControl.AvailableRoutingCodes.Clear();
                foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMRoutingCodes())
                {
                    oBOMTargetControl.AvailableRoutingCodes.Add(oPair);
                }
                #endregion BOMRule Setup
            }
            else if (PKCore.CoreRoutines.IsPricingRule(SourceRule))
            {
                #region PricingRule Setup
                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.SwitchPriceBook:
                        // SwitchPriceBook has no target, so its whole target group is hidden. Its
                        // action editor is set up in the second switch below.
                        ShowTargetOptions = false;
                        break;
                    default:

                        // Every other pricing rule lists the modifiers of its own price book. The
                        // cast to PricingRule requires the rule to be that type and throws
                        // otherwise.
                        oPricingModifierTargetControl.Visible = true;
                        oPricingModifierTargetControl.AvailablePricingMods.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetPricingModifiers(((PKRules.PricingRule)SourceRule).PriceBookID))
                        {
                            oPricingModifierTargetControl.AvailablePricingMods.Add(oPair);
                        }

                        break;
                }
                #endregion PricingRule Setup
            }
            else
            {
                #region SimpleRule Setup

                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.ShowHide:
                        // ShowHide uses window question groups. A group is required, while the
                        // question and answer may be left blank. The designer turns
                        // AutoRefreshAvailableQuestionGroups off, so the groups are refreshed
                        // explicitly once the list is full.
                        oQnATargetControl.Visible = true;
                        oQnATargetControl.ShowQuestionGroups = true;
                        oQnATargetControl.AllowBlankQuestionGroup = false;
                        oQnATargetControl.AllowBlankQuestion = true;
                        oQnATargetControl.AllowBlankAnswer = true;

                        oQnATargetControl.AvailableQuestionGroups.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWindowQuestionGroups())
                        {
                            oQnATargetControl.AvailableQuestionGroups.Add(oPair);
                        }
                        oQnATargetControl.RefreshAvailableQuestionGroups(true);
                        break; 
                   
                    // EnableDisable uses the same blank rules as ShowHide but lists wrapping
                    // question groups instead of window ones.
                    case PKRules.SimpleRuleTypes.EnableDisable:
                        oQnATargetControl.Visible = true;
                        oQnATargetControl.ShowQuestionGroups = true;
                        oQnATargetControl.AllowBlankQuestionGroup = false;
                        oQnATargetControl.AllowBlankQuestion = true;
                        oQnATargetControl.AllowBlankAnswer = true;

                        oQnATargetControl.AvailableQuestionGroups.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWrappingQuestionGroups())
                        {
                            oQnATargetControl.AvailableQuestionGroups.Add(oPair);
                        }
                        oQnATargetControl.RefreshAvailableQuestionGroups(true);
                        break;

                    // ResetAnswer hides groups and lists grille app questions directly. A question
                    // is required and the answer may be blank, so this refreshes questions rather
                    // than groups.
                    case PKRules.SimpleRuleTypes.ResetAnswer:
                        oQnATargetControl.Visible = true;
                        oQnATargetControl.ShowQuestionGroups = false;
                        oQnATargetControl.AllowBlankQuestionGroup = false;
                        oQnATargetControl.AllowBlankQuestion = false;
                        oQnATargetControl.AllowBlankAnswer = true;

                        oQnATargetControl.AvailableQuestions.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrilleAppQuestions())
                        {
                            oQnATargetControl.AvailableQuestions.Add(oPair);
                        }
                        oQnATargetControl.RefreshAvailableQuestions(true);
                        break;

                    case PKRules.SimpleRuleTypes.DisplayMessage:

                        // DisplayMessage picks its target editor from the type of the rule's
                        // existing Target, so Target must not be null here. Grille and
                        // GrillePattern targets get the grille editor with both apps and patterns.
                        // Any other type gets the question editor with window groups, and there
                        // group, question and answer are all required.
                        switch (SourceRule.Target.Type)
                        {
                            default:

                                oQnATargetControl.Visible = true;
                                oQnATargetControl.ShowQuestionGroups = true;
                                oQnATargetControl.AllowBlankQuestionGroup = false;
                                oQnATargetControl.AllowBlankQuestion = false;
                                oQnATargetControl.AllowBlankAnswer = false;

                                oQnATargetControl.AvailableQuestionGroups.Clear();
                                foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWindowQuestionGroups())
                                {
                                    oQnATargetControl.AvailableQuestionGroups.Add(oPair);
                                }
                                oQnATargetControl.RefreshAvailableQuestionGroups(true);
                                break;

                            case PKRules.SimpleRuleQuestionTypes.Grille:
                            case PKRules.SimpleRuleQuestionTypes.GrillePattern:

                                // The grille lists are cleared before they are filled, as in the
                                // other branches. Unlike ShowHideGrid, no "All" entry is added to
                                // either list here.
                                this.oGrilleTargetControl.Visible = true;
                                this.oGrilleTargetControl.AvailableGrilleApps.Clear();
                                foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrilleApps())
                                {
                                    this.oGrilleTargetControl.AvailableGrilleApps.Add(oPair);
                                }
                                this.oGrilleTargetControl.AvailableGrillePatterns.Clear();
                                foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrillePatterns())
                                {
                                    this.oGrilleTargetControl.AvailableGrillePatterns.Add(oPair);
                                }
                                break;

                        }
                        break;

                    case PKRules.SimpleRuleTypes.OpenLink:
                        // OpenLink follows DisplayMessage's question path, requiring group,
                        // question and answer, but it lists wrapping question groups.
                        oQnATargetControl.Visible = true;
                        oQnATargetControl.ShowQuestionGroups = true;
                        oQnATargetControl.AllowBlankQuestionGroup = false;
                        oQnATargetControl.AllowBlankQuestion = false;
                        oQnATargetControl.AllowBlankAnswer = false;

                        oQnATargetControl.AvailableQuestionGroups.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWrappingQuestionGroups())
                        {
                            oQnATargetControl.AvailableQuestionGroups.Add(oPair);
                        }
                        oQnATargetControl.RefreshAvailableQuestionGroups(true);

                        break;

                    case PKRules.SimpleRuleTypes.Chain:
                        // Chain hides groups and lists grille app questions. Both question and
                        // answer are required, and the questions are refreshed explicitly.
                        oQnATargetControl.Visible = true;
                        oQnATargetControl.ShowQuestionGroups = false;
                        oQnATargetControl.AllowBlankQuestion = false;
                        oQnATargetControl.AllowBlankAnswer = false;

                        oQnATargetControl.AvailableQuestions.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrilleAppQuestions())
                        {
                            oQnATargetControl.AvailableQuestions.Add(oPair);
                        }
                        oQnATargetControl.RefreshAvailableQuestions(true);
                        break;

                    case PKRules.SimpleRuleTypes.WindowTransform:

                        // WindowTransform has no target, so its target group is hidden and only
                        // the transform action editor is shown later.
                        ShowTargetOptions = false;
                        break;

                    case PKRules.SimpleRuleTypes.ShowHideGrid:

                        // ShowHideGrid shows both grille lists. Each list starts with an "All"
                        // entry with value "-1", added ahead of the real apps and patterns.
                        this.oGrilleTargetControl.Visible = true;
                        this.oGrilleTargetControl.ShowGrilleApps = true;
                        this.oGrilleTargetControl.ShowGrillePatterns = true;
                        this.oGrilleTargetControl.AvailableGrilleApps.Clear();
                        KeyValuePair<string, string> oAllGrilleAppsValuePair = new KeyValuePair<string, string>("All", "-1");
                        this.oGrilleTargetControl.AvailableGrilleApps.Add(oAllGrilleAppsValuePair);
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrilleApps())
                        {
                            this.oGrilleTargetControl.AvailableGrilleApps.Add(oPair);
                        }
                        this.oGrilleTargetControl.AvailableGrillePatterns.Clear();
                        KeyValuePair<string, string> oAllGrillePatternsValuePair = new KeyValuePair<string, string>("All", "-1");
                        this.oGrilleTargetControl.AvailableGrillePatterns.Add(oAllGrillePatternsValuePair);
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrillePatterns())
                        {
                            this.oGrilleTargetControl.AvailableGrillePatterns.Add(oPair);
                        }
                        break;

                    case PKRules.SimpleRuleTypes.ChangeLabel:
                        // ChangeLabel shows only grille apps, and ChangeTip below shows only
                        // grille patterns. Each branch fills only the list it shows.
                        this.oGrilleTargetControl.Visible = true;
                        this.oGrilleTargetControl.ShowGrilleApps = true;
                        this.oGrilleTargetControl.ShowGrillePatterns = false;
                        this.oGrilleTargetControl.AvailableGrilleApps.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrilleApps())
                        {
                            this.oGrilleTargetControl.AvailableGrilleApps.Add(oPair);
                        }
                        break;

                    case PKRules.SimpleRuleTypes.ChangeTip:
                        this.oGrilleTargetControl.Visible = true;
                        this.oGrilleTargetControl.ShowGrilleApps = false;
                        this.oGrilleTargetControl.ShowGrillePatterns = true;
                        this.oGrilleTargetControl.AvailableGrillePatterns.Clear();
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrillePatterns())
                        {
                            this.oGrilleTargetControl.AvailableGrillePatterns.Add(oPair);
                        }
                        break;

                    case PKRules.SimpleRuleTypes.SwitchDrawingParametric:
                        // SwitchDrawingParametric has no target, so its target group is hidden.
                        ShowTargetOptions = false;
                        break;

                    case PKRules.SimpleRuleTypes.SetDrawingParameterValue:

                        // The parameter list is filled only when the rule already has a Parameter.
                        // SourceParametric is set first, then every parameter of that parameter's
                        // assigned parametric is listed as its name paired with its integer ID.
                        // With no Parameter, the list is not touched.
                        this.oDrawingParamterTargetControl.Visible = true;

                        if (((PKRules.SetParameterValueDrawingRule)SourceRule).Parameter != null)
                        {
                            this.oDrawingParamterTargetControl.SourceParametric = ((PKRules.SetParameterValueDrawingRule)SourceRule).Parameter.AssignedParametric;
                            oDrawingParamterTargetControl.AvailableDrawingParameters.Clear();
                            foreach (PKRules.DrawingParametricParameter oParameter in ((PKRules.SetParameterValueDrawingRule)SourceRule).Parameter.AssignedParametric.Parameters)
                            {
                                oDrawingParamterTargetControl.AvailableDrawingParameters.Add(new KeyValuePair<string, int>(oParameter.Name, oParameter.ID));
                            }
                        }

                        break;
                }

                #endregion SimpleRule Setup
            }

            // This second pass picks the action editor by rule type, separately from the
            // BOM/pricing/simple branch above.
            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.BOMExcludeAssembly:
                case PKRules.SimpleRuleTypes.BOMIncludeAssembly:
                case PKRules.SimpleRuleTypes.BOMExcludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMIncludeOccurrence:
                case PKRules.SimpleRuleTypes.BOMExcludePart:
                case PKRules.SimpleRuleTypes.BOMIncludePart:
                case PKRules.SimpleRuleTypes.BOMExcludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludeAssemblyInstruction:
                case PKRules.SimpleRuleTypes.BOMExcludePartInstruction:
                case PKRules.SimpleRuleTypes.BOMIncludePartInstruction:
                    // All ten include/exclude types share one action editor. It needs no option
                    // lists filled here.
                    oExcludeIncludeActionControl.Visible = true;
                    break;
                case PKRules.SimpleRuleTypes.BOMValue:
                case PKRules.SimpleRuleTypes.BOMVirtualLookup:
                case PKRules.SimpleRuleTypes.BOMVarianceValue:
                case PKRules.SimpleRuleTypes.BOMOtherValue:
                case PKRules.SimpleRuleTypes.BOMInstructionValue:
                case PKRules.SimpleRuleTypes.BOMTotalAssemblyValue:
                case PKRules.SimpleRuleTypes.BOMRoutingCodeValue:
                case PKRules.SimpleRuleTypes.BOMASIFunction:
                    // BOM value-style types list every lookup table plus the virtual functions for
                    // this exact rule type.
                    oBOMValueActionControl.Visible = true;
                    oBOMValueActionControl.AvailableTableLookups.Clear();
                    foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMLookupTables())
                    {
                        oBOMValueActionControl.AvailableTableLookups.Add(oPair);
                    }
                    oBOMValueActionControl.AvailableFunctionLookups.Clear();
                    foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMVirtualFunctions(SourceRule.RuleType))
                    {
                        oBOMValueActionControl.AvailableFunctionLookups.Add(oPair);
                    }

                    // When the template setting is on and the type-specific call added nothing,
                    // every virtual function is listed instead. For example, 0 type-specific
                    // functions with the setting on gives the full list. With 3 type-specific
                    // functions, only those 3 are listed, whatever the setting.
                    if (PKCore.CoreSettings.CurrentSystemSettings.CurrentTemplateSettings.LoadAllVirtualFunctionsOnNoneAvailable && oBOMValueActionControl.AvailableFunctionLookups.Count <= 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMVirtualFunctions())
                        {
                            oBOMValueActionControl.AvailableFunctionLookups.Add(oPair);
                        }
                    }
                    // Custom functions are reloaded only after the lookup and function lists have
                    // been filled.
                    oBOMValueActionControl.ReloadCustomFunctions();
                    break;

                case PKRules.SimpleRuleTypes.Pricing:
                    // Initialize receives the rule's price book before the editor is shown and
                    // before its modifier, variable and lookup lists are refilled from that same
                    // book.
                    oPricingValueActionControl.Initialize(((PKRules.PricingRule)SourceRule).PriceBookID);
                    oPricingValueActionControl.Visible = true;
                    oPricingValueActionControl.AvailablePriceMods.Clear();
                    foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetPricingModifiers(((PKRules.PricingRule)SourceRule).PriceBookID))
                    {
                        oPricingValueActionControl.AvailablePriceMods.Add(oPair);
                    }
                    oPricingValueActionControl.AvailableCustomVariables.Clear();
                    foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetPricingVariables(((PKRules.PricingRule)SourceRule).PriceBookID))
                    {
                        oPricingValueActionControl.AvailableCustomVariables.Add(oPair);
                    }
                    oPricingValueActionControl.AvailableLookupTables.Clear();
                    foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetPricingLookups(((PKRules.PricingRule)SourceRule).PriceBookID))
                    {
                        oPricingValueActionControl.AvailableLookupTables.Add(oPair);
                    }

                    break;
                case PKRules.SimpleRuleTypes.SwitchPriceBook:
                    // SwitchPriceBook lists every price book, each paired with an integer ID.
                    oSwitchPriceBookControl.Visible = true;
                    oSwitchPriceBookControl.AvailablePriceBookIDs.Clear();
                    foreach (KeyValuePair<string, int> oPair in PKCore.CoreRoutines.GetPricingBooks())
                    {
                        oSwitchPriceBookControl.AvailablePriceBookIDs.Add(oPair);
                    }
                    break;
                case PKRules.SimpleRuleTypes.ShowHide:
                case PKRules.SimpleRuleTypes.EnableDisable:
                case PKRules.SimpleRuleTypes.ResetAnswer:
                case PKRules.SimpleRuleTypes.ShowHideGrid:
                    // The four show/hide-style types show the shared action editor and reload its
                    // custom functions. The target group's visibility is then adjusted by the
                    // custom-filter sync in LoadRuleDetails.
                    oShowEnableHideDisableActionControl.Visible = true;
                    oShowEnableHideDisableActionControl.ReloadCustomFunctions();
                    break;
                case PKRules.SimpleRuleTypes.DisplayMessage:
                case PKRules.SimpleRuleTypes.OpenLink:
                case PKRules.SimpleRuleTypes.Chain:
                case PKRules.SimpleRuleTypes.ChangeLabel:
                case PKRules.SimpleRuleTypes.ChangeTip:
                    // These types have no action editor, so the whole action group is hidden.
                    // Their condition options are narrowed further below.
                    ShowActionOptions = false;
                    break;
                case PKRules.SimpleRuleTypes.WindowTransform:

                    // WindowTransform lists product types and window shapes. Each list is cleared
                    // and then filled from its own call.
                    oTransformActionControl.Visible = true;
                    oTransformActionControl.AvailableProductTypes.Clear();
                    foreach (KeyValuePair<string, WeltaRia.ProductTypes> oPair in PKCore.CoreRoutines.GetProductTypes(true))
                    {
                        oTransformActionControl.AvailableProductTypes.Add(oPair);
                    }
                    oTransformActionControl.AvailableShapes.Clear();
                    foreach (KeyValuePair<string, WeltaRia.WindowTypes> oPair in PKCore.CoreRoutines.GetShapes(true))
                    {
                        oTransformActionControl.AvailableShapes.Add(oPair);
                    }
                    break;
                case PKRules.SimpleRuleTypes.SwitchDrawingParametric:
                    // The drawing parametric list pairs each name with an integer ID.
                    oSwitchDrawingParametricControl.Visible = true;
                    oSwitchDrawingParametricControl.AvailableDrawingParametrics.Clear();
                    foreach (KeyValuePair<string, int> oPair in PKCore.CoreRoutines.GetDrawingParametrics())
                    {
                        oSwitchDrawingParametricControl.AvailableDrawingParametrics.Add(oPair);
                    }
                    break;

                case PKRules.SimpleRuleTypes.SetDrawingParameterValue:

                    oDrawingParameterValueActionControl.Visible = true;
                    // The value editor gets the rule's current Parameter, which may be null. Later
                    // changes arrive through ParameterChanged or through a selection in the target
                    // editor.
                    oDrawingParameterValueActionControl.SourceParameter = ((PKRules.SetParameterValueDrawingRule)SourceRule).Parameter;
                    
                    break;
            }

            // The condition editor is shown for every type. Its custom function type depends on
            // the rule kind: BOM rules get Part, pricing rules get PricingModifier, the listed
            // simple types get Window, and WindowTransform or any unlisted type gets NotSet.
            oStandardConditionControl.Visible = true;
            if (PKCore.CoreRoutines.IsBOMRule(SourceRule))
            {
                oStandardConditionControl.CustomFunctionType = WeltaRiaEditor.PKScriptGenerator.CustomFunctionTypes.Part;
            }
            else if (PKCore.CoreRoutines.IsPricingRule(SourceRule))
            {
                // Pricing conditions are tied to the rule's price book, so the price book ID is
                // set before the function type.
                oStandardConditionControl.PriceBookID = ((PKRules.PricingRule)SourceRule).PriceBookID;
                oStandardConditionControl.CustomFunctionType = WeltaRiaEditor.PKScriptGenerator.CustomFunctionTypes.PricingModifier;
            }
            else
            {
                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.ShowHide:
                    case PKRules.SimpleRuleTypes.DisplayMessage:
                    case PKRules.SimpleRuleTypes.ShowHideGrid:
                    case PKRules.SimpleRuleTypes.ResetAnswer:
                        oStandardConditionControl.CustomFunctionType = WeltaRiaEditor.PKScriptGenerator.CustomFunctionTypes.Window;
                        break;
                    case PKRules.SimpleRuleTypes.EnableDisable:
                    case PKRules.SimpleRuleTypes.OpenLink:
                    case PKRules.SimpleRuleTypes.Chain:
                    case PKRules.SimpleRuleTypes.ChangeLabel:
                    case PKRules.SimpleRuleTypes.ChangeTip:
                        oStandardConditionControl.CustomFunctionType = WeltaRiaEditor.PKScriptGenerator.CustomFunctionTypes.Window;
                        break;
                    case PKRules.SimpleRuleTypes.WindowTransform:
                    default:
                        oStandardConditionControl.CustomFunctionType = WeltaRiaEditor.PKScriptGenerator.CustomFunctionTypes.NotSet;
                        break;
                }
            }

            // Pricing rules turn custom sizing conditions on. The message, link, chain, label and
            // tip types see only window location conditions, with every QA, DA and grille group
            // off. Any flag a type does not assign here keeps the value it had before.
            if (PKCore.CoreRoutines.IsPricingRule(SourceRule))
            {
                oStandardConditionControl.ShowCustomSizingConditions = true;
            }
            else
            {
                switch (SourceRule.RuleType)
                {
                    case PKRules.SimpleRuleTypes.DisplayMessage:
                    case PKRules.SimpleRuleTypes.OpenLink:
                    case PKRules.SimpleRuleTypes.Chain:
                    case PKRules.SimpleRuleTypes.ChangeLabel:
                    case PKRules.SimpleRuleTypes.ChangeTip:
                        oStandardConditionControl.ShowWindowLocationConditions = true;
                        oStandardConditionControl.ShowWindowQAConditions = false;
                        oStandardConditionControl.ShowWindowDAConditions = false;
                        oStandardConditionControl.ShowGrilleAppQACondiations = false;
                        oStandardConditionControl.ShowWrappingQAConditions = false;
                        oStandardConditionControl.ShowGrilleAppConditions = false;
                        oStandardConditionControl.ShowGrillePatternConditions = false;
                        break;
                }
            }



            // EnableDisable and OpenLink also drop window DA conditions. For OpenLink this is
            // already off from the block above, so only EnableDisable changes.
            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.EnableDisable:
                case PKRules.SimpleRuleTypes.OpenLink:
                    oStandardConditionControl.ShowWindowDAConditions = false;
                    break;
            }

            // The rule is passed to the condition editor only after its function type and option
            // flags are set.
            oStandardConditionControl.SourceRule = SourceRule;

            // This brings the filtering options into line with whatever question and answer the
            // question editor holds once its lists are rebuilt.
            UpdateFilteringOptions();
        }
        #endregion

        #region Class Event Handler(s)
        /// <summary>
        /// Event called programmatically to raise the SourceRuleChanged event handler
        /// </summary>
        protected virtual void OnSourceRuleChanged()
        {
            // Raised only from the SourceRule setter, and only on a real change. With no
            // subscribers, nothing is called.
            if (SourceRuleChanged != null)
            {
                SourceRuleChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Event called programmatically to raise the ShowTargetOptionsChanged event handler
        /// </summary>
        protected virtual void OnShowTargetOptionsChanged()
        {
            // The group box's visibility is updated before listeners are notified, so they see the
            // new layout.
            gbTarget.Visible = ShowTargetOptions;

            if (ShowTargetOptionsChanged != null)
            {
                ShowTargetOptionsChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Event called programmatically to raise the ShowActionOptionsChanged event handler
        /// </summary>
        protected virtual void OnShowActionOptionsChanged()
        {
            // As with the target group, gbAction is updated before ShowActionOptionsChanged is
            // raised.
            gbAction.Visible = ShowActionOptions;

            if (ShowActionOptionsChanged != null)
            {
                ShowActionOptionsChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Event called programmatically to raise the ShowConditionOptionsChanged event handler
        /// </summary>
        protected virtual void OnShowConditionOptionsChanged()
        {
            // As with the other groups, gbCondition is updated before ShowConditionOptionsChanged
            // is raised.
            gbCondition.Visible = ShowConditionOptions;

            if (ShowConditionOptionsChanged != null)
            {
                ShowConditionOptionsChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Called programmatically to raise the AddEditTableLookupClicked Event.
        /// </summary>
        protected virtual void OnAddEditTableLookupClicked()
        {
            // Raised from the BOM value editor's click handler before it rebuilds the lookup table
            // list.
            if (AddEditTableLookupClicked != null)
            {
                AddEditTableLookupClicked(this, new EventArgs());
            }
        }

        /// <summary>
        /// Event handler for the SelectedQuestionGroupChanged of the oQnATargetControl Control
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void oQnATargetControl_SelectedQuestionGroupChanged(object sender, EventArgs e)
        {
            // This reads SourceRule.RuleType, so a rule must already be loaded. ShowHide lists the
            // window questions of the chosen group. An empty group value leaves the question list
            // empty.
            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.ShowHide:
                    oQnATargetControl.AvailableQuestions.Clear();
                    if (oQnATargetControl.SelectedQuestionGroup.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWindowQuestions(oQnATargetControl.SelectedQuestionGroup.Value))
                        {
                            oQnATargetControl.AvailableQuestions.Add(oPair);
                        }
                    }
                    
                    break;
                case PKRules.SimpleRuleTypes.DisplayMessage:

                    // DisplayMessage keeps only questions with at least one window answer. Its
                    // answer is required, so a question with no answers could not be completed.
                    oQnATargetControl.AvailableQuestions.Clear();
                    if (oQnATargetControl.SelectedQuestionGroup.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWindowQuestions(oQnATargetControl.SelectedQuestionGroup.Value))
                        {
                            if(PKCore.CoreRoutines.GetWindowAnswers(oPair.Value).Length > 0)
                            {
                                oQnATargetControl.AvailableQuestions.Add(oPair);
                            }
                        }
                    }

                    break;
                case PKRules.SimpleRuleTypes.EnableDisable:
                    // EnableDisable lists the chosen group's wrapping questions, without filtering
                    // them by answers.
                    oQnATargetControl.AvailableQuestions.Clear();
                    if (oQnATargetControl.SelectedQuestionGroup.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWrappingQuestions(oQnATargetControl.SelectedQuestionGroup.Value))
                        {
                            oQnATargetControl.AvailableQuestions.Add(oPair);
                        }
                    }
                    
                    break;

                case PKRules.SimpleRuleTypes.OpenLink:

                    // OpenLink also requires an answer, so it keeps only wrapping questions that
                    // have at least one wrapping answer.
                    oQnATargetControl.AvailableQuestions.Clear();
                    if (oQnATargetControl.SelectedQuestionGroup.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWrappingQuestions(oQnATargetControl.SelectedQuestionGroup.Value))
                        {
                            if (PKCore.CoreRoutines.GetWrappingAnswers(oPair.Value).Length > 0)
                            {
                                oQnATargetControl.AvailableQuestions.Add(oPair);
                            }
                        }
                    }

                    break;
            }

            // ResetAnswer, Chain and any other type leave the question list unchanged but still
            // refresh it. The refresh is needed because the designer turned automatic refreshing
            // off.
            oQnATargetControl.RefreshAvailableQuestions(true);
            UpdateFilteringOptions();
        }

        /// <summary>
        /// Event handler for the SelectedQuestionChanged of the oQnATargetControl Control
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void oQnATargetControl_SelectedQuestionChanged(object sender, EventArgs e)
        {
            // Each type takes its answers from a different source: window answers for ShowHide and
            // DisplayMessage, wrapping answers for EnableDisable and OpenLink, and grille app
            // answers for ResetAnswer and Chain. The list is cleared first, and an empty question
            // value leaves it empty.
            switch (SourceRule.RuleType)
            {
                case PKRules.SimpleRuleTypes.ShowHide:
                case PKRules.SimpleRuleTypes.DisplayMessage:
                    oQnATargetControl.AvailableAnswers.Clear();
                    if (oQnATargetControl.SelectedQuestion.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWindowAnswers(oQnATargetControl.SelectedQuestion.Value))
                        {
                            oQnATargetControl.AvailableAnswers.Add(oPair);
                        }
                    }
                    
                    break;
                case PKRules.SimpleRuleTypes.EnableDisable:
                case PKRules.SimpleRuleTypes.OpenLink:
                    oQnATargetControl.AvailableAnswers.Clear();
                    if (oQnATargetControl.SelectedQuestion.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetWrappingAnswers(oQnATargetControl.SelectedQuestion.Value))
                        {
                            oQnATargetControl.AvailableAnswers.Add(oPair);
                        }
                    }

                    break;
                case PKRules.SimpleRuleTypes.ResetAnswer:
                case PKRules.SimpleRuleTypes.Chain:
                    oQnATargetControl.AvailableAnswers.Clear();
                    if (oQnATargetControl.SelectedQuestion.Value.Length > 0)
                    {
                        foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetGrilleAppAnswers(oQnATargetControl.SelectedQuestion.Value))
                        {
                            oQnATargetControl.AvailableAnswers.Add(oPair);
                        }
                    }

                    break;
            }

            // Answers are refreshed explicitly, and the filtering options are recomputed because
            // the selected question has just changed.
            oQnATargetControl.RefreshAvailableAnswers(true);
            UpdateFilteringOptions();
        }

        /// <summary>
        /// Event handler for the SelectedAnswerChanged of the oQnATargetControl Control
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void oQnATargetControl_SelectedAnswerChanged(object sender, EventArgs e)
        {
            // A change of answer alone can switch the enabled options on or off, so the filtering
            // options are recomputed.
            UpdateFilteringOptions();
        }

        /// <summary>
        /// Event handler for the ParameterChanged event to refresh a drawing paramter rule.
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void TargetActionConditionRuleDetailsControl_ParameterChanged(object sender, EventArgs e)
        {
            // This handler is subscribed only while a SetDrawingParameterValue rule is the
            // SourceRule, which is what allows the cast. It pushes the rule's new Parameter into
            // the value editor.
            oDrawingParameterValueActionControl.SourceParameter = ((PKRules.SetParameterValueDrawingRule)SourceRule).Parameter;
        }

        /// <summary>
        /// Event handler for the SelectedDrawingParameterChanged of the oDrawingParamterTargetControl Control
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void oDrawingParamterTargetControl_SelectedDrawingParameterChanged(object sender, EventArgs e)
        {
            // When the user picks a parameter in the target editor, the value editor switches to
            // that parameter.
            oDrawingParameterValueActionControl.SourceParameter = oDrawingParamterTargetControl.GetSelectedParameter();
        }

        /// <summary>
        /// Event handler for the FilterTypeChanged event of the oShowEnableHideDisableActionControl Control
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void oShowEnableHideDisableActionControl_FilterTypeChanged(object sender, EventArgs e)
        {
            // Turning a custom filter on hides the target group, and turning it off shows the
            // group again. This matches the checks in validate and save, which skip the target
            // editor while the filter is on.
            ShowTargetOptions = !oShowEnableHideDisableActionControl.CustomFilter;
        }

        /// <summary>
        /// Event handler for the AddEditTableLookupClicked event of the oBOMValueActionControl Control
        /// </summary>
        /// <param name="sender">Sender of the event</param>
        /// <param name="e">Event arguments</param>
        private void oBOMValueActionControl_AddEditTableLookupClicked(object sender, EventArgs e)
        {
            // Outside listeners run first and synchronously. The table lookup list is then rebuilt
            // from GetBOMLookupTables so any tables they changed appear. The function lookup list
            // is not touched.
            OnAddEditTableLookupClicked();

            oBOMValueActionControl.AvailableTableLookups.Clear();
            foreach (KeyValuePair<string, string> oPair in PKCore.CoreRoutines.GetBOMLookupTables())
            {
                oBOMValueActionControl.AvailableTableLookups.Add(oPair);
            }

        }
        #endregion
    }
    #endregion
}
