/*
 * A Windows Forms panel for editing the action of a filter rule, choosing either standard
 * show/hide and enable/disable options or a custom filter function from a drop-down. The two radio
 * buttons decide which panel is visible, and the four checkboxes are kept consistent by
 * OnVisibilityOptionChanged and OnStateOptionChanged, which set a flag so the CheckedChanged
 * events caused by their own programmatic changes are ignored. LoadRuleDetails maps a rule's
 * SRActions value onto the controls, AreRuleDetailsValid reports missing choices, and
 * SaveDetailsToRule maps the controls back to one SRActions value. ShowVisibilityOptions and
 * ShowEnabledOptions hide whole groups and clear their checkboxes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    public partial class ShowEnableHideDisableActionControl : BaseControl
    {
        #region Events

        public event EventHandler FilterTypeChanged;

        public event EventHandler StandardFilterModified;

        public event EventHandler VisibilityOptionChanged;

        public event EventHandler StateOptionChanged;

        public event EventHandler SelectedCustomFunctionChanged;

        public event EventHandler ShowVisibilityOptionsStateChanged;

        public event EventHandler ShowEnabledOptionsStateChanged;

        #endregion

        #region Attributes

        /// <summary>
        /// Bound as the combo box's data source; each pair holds a display name (Key) and the
        /// function's ID as text (Value).
        /// </summary>
        private BindingList<KeyValuePair<String, string>> oAvailableCustomFunctions = new BindingList<KeyValuePair<string, string>>();

        private bool bShowVisbilityOptions = true;

        private bool bShowEnabledOptions = true;

        /// <summary>
        /// Set while OnVisibilityOptionChanged runs; together with bStateOptionChanging it makes
        /// nested CheckedChanged calls return without doing anything.
        /// </summary>
        private bool bVisibilityOptionChanging;

        private bool bStateOptionChanging;


        #endregion

        public ShowEnableHideDisableActionControl()
        {
            InitializeComponent();

            // Key is shown and Value is the selected value, which LoadRuleDetails and
            // SaveDetailsToRule treat as the numeric function ID; binding the list means
            // ReloadCustomFunctions refreshes the drop-down in place.
            cbxCustomFunction.DisplayMember = "Key";
            cbxCustomFunction.ValueMember = "Value";
            cbxCustomFunction.DataSource = AvailableCustomFunctions;
        }

        #region Properties

        public BindingList<KeyValuePair<String, string>> AvailableCustomFunctions
        {
            get { return oAvailableCustomFunctions; }
        }

        [DefaultValue(true)]
        public bool ShowVisibilityOptions
        {
            get { return bShowVisbilityOptions; }
            set 
            {
                // Acts only on a real change, so repeated assignments do not clear the checkboxes
                // or raise the event again.
                if (bShowVisbilityOptions != value)
                {
                    bShowVisbilityOptions = value;
                    OnShowVisibilityOptionsStateChanged();
                }
            }
        }


        [DefaultValue(true)]
        public bool ShowEnabledOptions
        {
            get { return bShowEnabledOptions; }
            set 
            {
                if (bShowEnabledOptions != value)
                {
                    bShowEnabledOptions = value;
                    OnShowEnabledOptionsStateChanged();
                }
            }
        }

        /// <summary>
        /// True while either option handler is running; both handlers test it first to skip
        /// cascaded checkbox events.
        /// </summary>
        private bool StandardFilterChanging
        {
            get
            {
                return VisibilityOptionChanging || StateOptionChanging;
            }
        }

        private bool VisibilityOptionChanging
        {
            get { return bVisibilityOptionChanging; }
            set { if((bVisibilityOptionChanging = value) != bVisibilityOptionChanging); }
        }

        private bool StateOptionChanging
        {
            get { return bStateOptionChanging; }
            set { if ((bStateOptionChanging = value) != bStateOptionChanging) ; }
        }

        public bool CustomFilter
        {
            get
            {
                return radCustomFilterFunctions.Checked;
            }
        }

        #endregion

        #region Overrides

        public override RuleDetailControlTypes Type
        {
            get
            {
                return RuleDetailControlTypes.Action;
            }
        }

        public override void ReloadCustomFunctions()
        {
            //Keep track of the selected option
            String sSelectedValue = null;
            // The value is captured first because clearing the bound list empties the combo box
            // and loses its selection.
            if (cbxCustomFunction.SelectedValue != null)
            {
                sSelectedValue = (String)cbxCustomFunction.SelectedValue;
            }

            //Reload the list of items for this control
            AvailableCustomFunctions.Clear();
            foreach (KeyValuePair<String, string> func in TemplatesLogicCore.CoreRoutines.GetCustomFunctions(CustomFunctionTypes.Filter, 0))
            {
                AvailableCustomFunctions.Add(func);
                // Reselects the item whose ID text equals the old one, so a function still
                // returned by the reload stays selected.
                if (sSelectedValue != null && func.Value == sSelectedValue)
                {
                    cbxCustomFunction.SelectedItem = func;
                }
            }
        }

        /// <summary>
        /// Checks every rule and collects all messages rather than stopping at the first failure;
        /// SourceRule is not read.
        /// </summary>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bValid = true;

            if (!radStandardFilterFunctions.Checked && !radCustomFilterFunctions.Checked)
            {
                ValidationErrors.AddMessage("Need to select one of the available filter functions.");
                bValid = false;
            }

            if (radStandardFilterFunctions.Checked)
            {
                // Standard options need Show or Hide whenever the visibility group is shown.
                if (ShowVisibilityOptions)
                {
                    if (!chkShow.Checked && !chkHide.Checked)
                    {
                        ValidationErrors.AddMessage("Need to select one of the available visibility options.");
                        bValid = false;
                    }
                }
                else
                {
                    // State options are checked here only when the visibility group is hidden, the
                    // state group is shown and Show is checked.
                    if (ShowEnabledOptions)
                    {
                        if (chkShow.Checked)
                        {
                            if (!chkEnable.Checked && !chkDisable.Checked)
                            {
                                ValidationErrors.AddMessage("Need to select one of the available state options.");
                                bValid = false;
                            }
                        }
                    }
                }
            }

            if (radCustomFilterFunctions.Checked)
            {
                // A custom filter needs a selected item; SelectedValue is null when nothing is
                // selected.
                if (cbxCustomFunction.SelectedValue == null)
                {
                    ValidationErrors.AddMessage("Need to select a custom filter function from the drop down.");
                    bValid = false;                
                }
            }

            return bValid;
        }

        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            bool bSuccess = true;

            switch (SourceRule.Action)
            {
                case SRActions.Hide:
                case SRActions.Show:
                case SRActions.Disable:
                case SRActions.Enable:
                case SRActions.ShowAndEnable:
                case SRActions.ShowAndDisable:
                    // Checking the radio button raises OnFilterTypeChanged, which makes the
                    // standard panel visible.
                    radStandardFilterFunctions.Checked = true;

                    // Combined actions set one box from each group: ShowAndDisable checks Show
                    // here and Disable below, while Enable or Disable alone leaves both visibility
                    // boxes as they were.
                    switch (SourceRule.Action)
                    {
                        case SRActions.Show:
                        case SRActions.ShowAndEnable:
                        case SRActions.ShowAndDisable:
                            // Each assignment raises the option handlers, so checking Show also
                            // clears Hide and re-enables the state boxes.
                            chkShow.Checked = true;
                            break;
                        case SRActions.Hide:
                            chkHide.Checked = true;
                            break;
                    }

                    switch (SourceRule.Action)
                    {
                        case SRActions.Enable:
                        case SRActions.ShowAndEnable:
                            chkEnable.Checked = true;
                            break;
                        case SRActions.Disable:
                        case SRActions.ShowAndDisable:
                            chkDisable.Checked = true;
                            break;
                    }


                    break;
                case SRActions.CustomFilterFunction:
                    radCustomFilterFunctions.Checked = true;
                    // Selects by the combo box's Value member, so the ID is compared with the text
                    // form stored in AvailableCustomFunctions.
                    cbxCustomFunction.SelectedValue = SourceRule.CustomActionFunctionID.ToString();
   
                    break;
                default:
                    // Any other action fails the load and leaves the controls unchanged.
                    bSuccess = false;
                    LoadErrors.AddMessage("The rule's action was unknown for a Q&A filter.");
                    break;
            }

            return bSuccess;
        }


        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {

            bool bSuccess = true;
            // When the visibility options are hidden, the state options alone decide the action
            // written to the rule.
            if (radStandardFilterFunctions.Checked)
            {
                if (ShowVisibilityOptions)
                {
                    if (chkShow.Checked)
                    {
                        // With Show checked and the state group shown: Show + Enable gives
                        // ShowAndEnable, Show + Disable gives ShowAndDisable, and neither gives
                        // plain Show.
                        if (ShowEnabledOptions)
                        {
                            if (chkEnable.Checked)
                            {
                                SourceRule.Action = SRActions.ShowAndEnable;
                            }
                            else if (chkDisable.Checked)
                            {
                                SourceRule.Action = SRActions.ShowAndDisable;
                            }
                            else
                            {
                                SourceRule.Action = SRActions.Show;
                            }
                        }
                        else
                        {
                            SourceRule.Action = SRActions.Show;
                        }
                    }
                    else if (chkHide.Checked)
                    {
                        // Hide ignores the state boxes; OnVisibilityOptionChanged clears and
                        // disables them when Hide is checked.
                        SourceRule.Action = SRActions.Hide;
                    }
                    else
                    {
                        bSuccess = false;
                        SaveErrors.AddMessage("No visibility options are selected.");
                    }
                }
                else
                {
                    // Neither state box checked fails the save with a message and leaves Action as
                    // it was.
                    if (chkEnable.Checked)
                    {
                        SourceRule.Action = SRActions.Enable;
                    }
                    else if (chkDisable.Checked)
                    {
                        SourceRule.Action = SRActions.Disable;
                    }
                    else
                    {
                        bSuccess = false;
                        SaveErrors.AddMessage("No state options are selected.");
                    }
                }
            }
            else if (radCustomFilterFunctions.Checked)
            {
                if (cbxCustomFunction.SelectedValue != null)
                {
                    SourceRule.Action = SRActions.CustomFilterFunction;
                    // Int32.Parse throws if the selected value is not numeric text.
                    SourceRule.CustomActionFunctionID = Int32.Parse(cbxCustomFunction.SelectedValue.ToString());
                    KeyValuePair<string, string> func = (KeyValuePair<string, string>)cbxCustomFunction.SelectedItem;
                    // The rule keeps both the ID and a CustomFunction built from the displayed
                    // name; the rule's Target is cleared for custom functions.
                    SourceRule.CustomActionFunction = new CustomFunction(SourceRule.CustomActionFunctionID, func.Key, CustomFunctionTypes.Filter);
                    SourceRule.Target = null;
                }
            }
            else
            {
                bSuccess = false;
                SaveErrors.AddMessage("No filter type option was is specified.");
            }

            return bSuccess;
        }

        #endregion

        #region Event Handlers

        protected virtual void OnFilterTypeChanged()
        {
            // Both panels are hidden first so one, or none when neither radio is checked, ends up
            // visible; switching radios raises this once for each button.
            pnlStandardFilterFunctions.Visible = false;
            pnlCustomFilterFunctions.Visible = false;

            if (radStandardFilterFunctions.Checked)
            {
                pnlStandardFilterFunctions.Visible = true;
            }
            else if (radCustomFilterFunctions.Checked)
            {
                pnlCustomFilterFunctions.Visible = true;
            }

            if (FilterTypeChanged != null)
            {
                FilterTypeChanged(this, new EventArgs());
            }
        }

        protected virtual void OnStandardFilterModified()
        {
            if (StandardFilterModified != null)
            {
                StandardFilterModified(this, new EventArgs());
            }
        }

        protected virtual void OnVisibilityOptionChanged(String ChangedOption)
        {
            if (!StandardFilterChanging)
            {
                // Set before touching any checkbox so the CheckedChanged events these assignments
                // raise, and any raised by the event handlers below, return at once; it is cleared
                // only after the events.
                VisibilityOptionChanging = true;

                // With neither visibility box checked, the state boxes are re-enabled and Enable
                // is checked if no state was chosen; e.g. unchecking Hide leaves Enable checked
                // and both state boxes enabled.
                if (!chkShow.Checked && !chkHide.Checked)
                {
                    if (!chkEnable.Checked && !chkDisable.Checked)
                    {
                        chkEnable.Checked = true;
                    }

                    chkEnable.Enabled = true;
                    chkDisable.Enabled = true;
                }
                else
                {
                    switch (ChangedOption)
                    {
                        case "Show":
                            if (chkShow.Checked)
                            {
                                chkHide.Checked = false;
                                
                                chkEnable.Enabled = true;
                                chkDisable.Enabled = true;
                            }
                            break;
                        case "Hide":
                            if (chkHide.Checked)
                            {
                                // Checking Hide unchecks Show and clears and disables both state
                                // boxes, while checking Show above re-enables them.
                                chkShow.Checked = false;

                                chkEnable.Checked = false;
                                chkEnable.Enabled = false;
                                chkDisable.Checked = false;
                                chkDisable.Enabled = false;
                            }
                            break;
                    }
                }

                if (VisibilityOptionChanged != null)
                {
                    VisibilityOptionChanged(this, new EventArgs());
                }

                OnStandardFilterModified();
                VisibilityOptionChanging = false;
            }

        }



        /// <summary>
        /// Mirrors OnVisibilityOptionChanged for the state boxes, under its own flag.
        /// </summary>
        protected virtual void OnStateOptionChanged(String ChangedOption)
        {
            if (!StandardFilterChanging)
            {
                StateOptionChanging = true;
                // If both state boxes end up unchecked, Show is checked instead; otherwise a newly
                // checked box unchecks its partner.
                if (!chkEnable.Checked && !chkDisable.Checked)
                {
                    chkShow.Checked = true;
                }
                else
                {
                    switch (ChangedOption)
                    {
                        case "Enable":
                            if (chkEnable.Checked)
                            {
                                chkDisable.Checked = false;
                            }
                            break;
                        case "Disable":
                            if (chkDisable.Checked)
                            {
                                chkEnable.Checked = false;
                            }
                            break;
                    }
                }

                if (StateOptionChanged != null)
                {
                    StateOptionChanged(this, new EventArgs());
                }

                OnStandardFilterModified();
                StateOptionChanging = false;
            }
        }

        protected virtual void OnSelectedCustomFunctionChanged()
        {
            //Notify parent property that the control value has changed
            if (SelectedCustomFunctionChanged != null)
            {
                SelectedCustomFunctionChanged(this, new EventArgs());
            }
        }



        protected virtual void OnShowVisibilityOptionsStateChanged()
        {
            // Hiding the group also unchecks Show and Hide; those changes run
            // OnVisibilityOptionChanged like user clicks, which can check Enable when no state box
            // was checked.
            gbVisibilityOptions.Visible = ShowVisibilityOptions;
            if (!ShowVisibilityOptions)
            {
                chkShow.Checked = false;
                chkHide.Checked = false;
            }

            if (ShowVisibilityOptionsStateChanged != null)
            {
                ShowVisibilityOptionsStateChanged(this, new EventArgs());
            }
        }

        protected virtual void OnShowEnabledOptionsStateChanged()
        {
            // Unchecking Enable or Disable here runs OnStateOptionChanged, which checks Show once
            // both are clear.
            gbStateOptions.Visible = ShowEnabledOptions;
            if (!ShowEnabledOptions)
            {
                chkEnable.Checked = false;
                chkDisable.Checked = false;
            }

            if (ShowEnabledOptionsStateChanged != null)
            {
                ShowEnabledOptionsStateChanged(this, new EventArgs());
            }

        }


        private void radStandardFilterFunctions_CheckedChanged(object sender, EventArgs e)
        {
            OnFilterTypeChanged();
        }

        private void radCustomFilterFunctions_CheckedChanged(object sender, EventArgs e)
        {
            OnFilterTypeChanged();
        }

        private void chkShow_CheckedChanged(object sender, EventArgs e)
        {
            // The option name passed here selects the branch in OnVisibilityOptionChanged and must
            // match its case labels.
            OnVisibilityOptionChanged("Show");
        }

        private void chkHide_CheckedChanged(object sender, EventArgs e)
        {
            OnVisibilityOptionChanged("Hide");
        }

        private void chkEnable_CheckedChanged(object sender, EventArgs e)
        {
            OnStateOptionChanged("Enable");
        }

        private void chkDisable_CheckedChanged(object sender, EventArgs e)
        {
            OnStateOptionChanged("Disable");
        }

        private void cbxCustomFunction_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedCustomFunctionChanged();
        }

        #endregion
    }

}
