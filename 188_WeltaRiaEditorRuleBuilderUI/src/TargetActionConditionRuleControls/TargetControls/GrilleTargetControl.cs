/*
 * Provides the target editor for a rule, where the user chooses either a grille app or a grille
 * pattern and then picks one entry from a drop-down. Two checkboxes choose the target type, and
 * each checked box shows a panel whose combo box is bound to a BindingList of display-text/value
 * pairs. The Show properties hide a checkbox, and ValidateGrilleOptions then locks the single
 * remaining visible one in the checked state. The CheckedChanged handlers route through
 * OnGrilleTargetTypeChanged, which keeps at most one box checked and shows the matching panel.
 * LoadRuleDetails fills the control from a SimpleRule's Target, AreRuleDetailsValid checks the
 * selection, and SaveDetailsToRule writes it back.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    public partial class GrilleTargetControl : BaseControl
    {
        /// <summary>
        /// Each pair holds the drop-down text as Key and the value stored in the rule as Value.
        /// Callers fill this list through AvailableGrilleApps, and the bound combo box picks up
        /// each addition.
        /// </summary>
        private System.ComponentModel.BindingList<KeyValuePair<System.String, System.String>> oAvailableGrilleApps
            = new System.ComponentModel.BindingList<KeyValuePair<System.String, System.String>>();
        private System.ComponentModel.BindingList<KeyValuePair<System.String, System.String>> oAvailableGrillePatterns
            = new System.ComponentModel.BindingList<KeyValuePair<System.String, System.String>>();

        /// <summary>
        /// Backing fields whose initial values match the DefaultValue attributes on the properties
        /// below.
        /// </summary>
        private bool bShowGrilleApps = true;
        private bool bShowGrillePatterns = true;
        private bool bAllowBothAppAndPatternSelections = false;

        public event EventHandler ShowGrilleAppsChanged;
        public event EventHandler ShowGrillePatternsChanged;
        public event EventHandler AllowBothAppAndPatternSelectionsChanged;

        public event EventHandler GrilleTargetTypeChanged;
        public event EventHandler SelectedGrilleAppChanged;
        public event EventHandler SelectedGrillePatternChanged;

        #region Constructors

        /// <summary>
        /// The combo boxes exist only after InitializeComponent, so binding follows it. Because the
        /// properties return the same list instances for the life of the control, entries added
        /// later still appear in the drop-downs.
        /// </summary>
        public GrilleTargetControl()
        {
            InitializeComponent();
            cbxGrilleApp.DisplayMember = "Key";
            cbxGrilleApp.ValueMember = "Value";
            cbxGrilleApp.DataSource = AvailableGrilleApps;

            cbxGrillePattern.DisplayMember = "Key";
            cbxGrillePattern.ValueMember = "Value";
            cbxGrillePattern.DataSource = AvailableGrillePatterns;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Read-only so the list instance bound in the constructor is never replaced; callers
        /// change its contents instead.
        /// </summary>
        public System.ComponentModel.BindingList<KeyValuePair<System.String, System.String>> AvailableGrilleApps
        {
            get { return oAvailableGrilleApps; }
        }

        public System.ComponentModel.BindingList<KeyValuePair<System.String, System.String>> AvailableGrillePatterns
        {
            get { return oAvailableGrillePatterns; }
        }

        /// <summary>
        /// The setter reacts only to a real change, so assigning the current value does not re-run
        /// validation or raise the event.
        /// </summary>
        [System.ComponentModel.DefaultValue(true)]
        public bool ShowGrilleApps
        {
            get { return bShowGrilleApps; }
            set
            {
                if (bShowGrilleApps != value)
                {
                    bShowGrilleApps = value;
                    OnShowGrilleAppsChanged();
                }
            }
        }

        [System.ComponentModel.DefaultValue(true)]
        public bool ShowGrillePatterns
        {
            get { return bShowGrillePatterns; }
            set
            {
                if (bShowGrillePatterns != value)
                {
                    bShowGrillePatterns = value;
                    OnShowGrillePatternsChanged();
                }
            }
        }

        [System.ComponentModel.DefaultValue(false)]
        public bool AllowBothAppAndPatternSelections
        {
            get { return bAllowBothAppAndPatternSelections; }
            set
            {
                if (bAllowBothAppAndPatternSelections != value)
                {
                    bAllowBothAppAndPatternSelections = value;
                    OnAllowBothAppAndPatternSelectionsChanged();
                }
            }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// If only one checkbox is visible, it is checked and disabled so the user cannot clear the
        /// only available target type. Otherwise it is re-enabled. For example, ShowGrillePatterns
        /// = false hides the pattern box, leaving the app box checked and locked. WinForms reports
        /// Visible as false until the control is actually shown, so calls made before display leave
        /// both boxes enabled. The Load handler repeats the check for that reason.
        /// </summary>
        private void ValidateGrilleOptions()
        {
            if (chkGrilleApp.Visible && !chkGrillePattern.Visible)
            {
                chkGrilleApp.Checked = true;
                chkGrilleApp.Enabled = false;
            }
            else
            {
                chkGrilleApp.Enabled = true;
            }

            if (chkGrillePattern.Visible && !chkGrilleApp.Visible)
            {
                chkGrillePattern.Checked = true;
                chkGrillePattern.Enabled = false;
            }
            else
            {
                chkGrillePattern.Enabled = true;
            }
        }
        #endregion

        #region Event Processing Methods

        /// <summary>
        /// The new visibility is applied before validation, because ValidateGrilleOptions reads the
        /// checkboxes' Visible state.
        /// </summary>
        protected virtual void OnShowGrilleAppsChanged()
        {
            chkGrilleApp.Visible = ShowGrilleApps;
            ValidateGrilleOptions();

            if (ShowGrilleAppsChanged != null)
                ShowGrilleAppsChanged(this, new EventArgs());
        }
        protected virtual void OnShowGrillePatternsChanged()
        {
            chkGrillePattern.Visible = ShowGrillePatterns;
            ValidateGrilleOptions();

            if (ShowGrillePatternsChanged != null)
                ShowGrillePatternsChanged(this, new EventArgs());
        }

        /// <summary>
        /// If both boxes are checked when the flag changes, the pattern box is cleared and the app
        /// box is kept.
        /// </summary>
        protected virtual void OnAllowBothAppAndPatternSelectionsChanged()
        {
            if (chkGrilleApp.Checked && chkGrillePattern.Checked)
            {
                chkGrillePattern.Checked = false;
            }

            if (AllowBothAppAndPatternSelectionsChanged != null)
                AllowBothAppAndPatternSelectionsChanged(this, new EventArgs());
        }

        /// <summary>
        /// Both panels are hidden first and then re-shown only for the boxes still checked. Setting
        /// Checked here fires the other box's handler, which calls this method again. Trace, with
        /// AllowBoth false: the user checks Pattern while App is checked. The Pattern handler
        /// clears App, and App's handler runs this method for "GrilleApp", which shows the pattern
        /// panel. The outer call then runs for "GrillePattern". As a result,
        /// GrilleTargetTypeChanged is raised twice for one click.
        /// </summary>
        protected virtual void OnGrilleTargetTypeChanged(string ChangedOption)
        {
            pnlGrilleApps.Visible = false;
            pnlGrillePatterns.Visible = false;
            switch (ChangedOption)
            {
                case "GrilleApp":
                    if (chkGrilleApp.Checked)
                        chkGrillePattern.Checked = false;
                    break;
                case "GrillePattern":
                    if (chkGrillePattern.Checked)
                        chkGrilleApp.Checked = false;
                    break;
            }

            // Whenever a change leaves neither box checked, App is forced back on, so the control
            // always ends with a target type.
            if (!(chkGrilleApp.Checked || chkGrillePattern.Checked))
                chkGrilleApp.Checked = true;

            if (chkGrilleApp.Checked)
                pnlGrilleApps.Visible = true;
            if (chkGrillePattern.Checked)
                pnlGrillePatterns.Visible = true;

            if (GrilleTargetTypeChanged != null)
                GrilleTargetTypeChanged(this, new EventArgs());
        }

        protected virtual void OnSelectedGrilleAppChanged()
        {
            if (SelectedGrilleAppChanged != null)
                SelectedGrilleAppChanged(this, new EventArgs());
        }
        protected virtual void OnSelectedGrillePatternChanged()
        {
            if (SelectedGrillePatternChanged != null)
                SelectedGrillePatternChanged(this, new EventArgs());
        }

        /// <summary>
        /// Combo selection changes, including those caused by data binding or by LoadRuleDetails,
        /// are forwarded as public events.
        /// </summary>
        private void cbxGrilleApp_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedGrilleAppChanged();
        }

        private void cbxGrillePattern_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedGrillePatternChanged();
        }

        private void chkGrilleApp_CheckedChanged(object sender, EventArgs e)
        {
            if(!AllowBothAppAndPatternSelections && chkGrilleApp.Checked)
                chkGrillePattern.Checked = false;

            OnGrilleTargetTypeChanged("GrilleApp");
        }

        private void chkGrillePattern_CheckedChanged(object sender, EventArgs e)
        {
            if(!AllowBothAppAndPatternSelections && chkGrillePattern.Checked)
                chkGrilleApp.Checked = false;

            OnGrilleTargetTypeChanged("GrillePattern");
        }

        private void GrilleTargetControl_Load(object sender, EventArgs e)
        {
            ValidateGrilleOptions();
        }
        #endregion

        #region Rule View Methods

        /// <summary>
        /// Marks this detail control as the rule's target editor.
        /// </summary>
        public override RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.Target; }
        }

        /// <summary>
        /// Every check runs, so all applicable messages are collected instead of stopping at the
        /// first one. SelectedValue is null when the combo has no selection, for example when its
        /// list is empty.
        /// </summary>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule,
            ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bSuccess = true;

            if (!(chkGrilleApp.Checked || chkGrillePattern.Checked))
            {
                ValidationErrors.AddMessage("Need to select either Grille App or Grille Pattern as a target.");
                bSuccess = false;
            }

            if (chkGrilleApp.Checked && chkGrillePattern.Checked)
            {
                ValidationErrors.AddMessage("Cannot specify both a Grille App and Grille Pattern as a target.");
                bSuccess = false;
            }

            if (chkGrilleApp.Checked && cbxGrilleApp.SelectedValue == null)
            {
                ValidationErrors.AddMessage("No grille app selected.");
                bSuccess = false;
            }
            if (chkGrillePattern.Checked && cbxGrillePattern.SelectedValue == null)
            {
                ValidationErrors.AddMessage("No grille pattern selected.");
                bSuccess = false;
            }

            return bSuccess;
        }

        /// <summary>
        /// Loads the specified target rule
        /// </summary>
        /// <returns>True = Success, False = Failure</returns>
        public override bool LoadRuleDetails(SimpleRule SourceRule,
            ref RuleDetailLoadErrorManager LoadErrors)
        {
            // Through the CheckedChanged handlers, clearing App while Pattern is unchecked forces
            // App back on. These two lines therefore leave the App box checked rather than
            // neither.
            bool bSuccess = true;

            chkGrilleApp.Checked = false;
            chkGrillePattern.Checked = false;

            // Rules with a custom action function leave the checkboxes untouched and still report
            // success.
            if (SourceRule.CustomActionFunctionID == (int)RuleBuilderCustomActions.None)
            {
                if (SourceRule.Target != null)
                {
                    if (SourceRule.Target.Type == SimpleRuleQuestionTypes.GrilleApp)
                    {
                        chkGrilleApp.Checked = true;
                        cbxGrilleApp.SelectedValue = SourceRule.Target.AnswerValue;
                    }
                    else if (SourceRule.Target.Type == SimpleRuleQuestionTypes.GrillePattern)
                    {
                        // Checking Pattern makes the handlers uncheck App and swap the visible
                        // panel before the value is selected.
                        chkGrillePattern.Checked = true;
                        cbxGrillePattern.SelectedValue = SourceRule.Target.AnswerValue;
                    }
                    else
                    {
                        bSuccess = false;
                        LoadErrors.AddMessage("The target type of the rule being loaded does not match a valid grille app/pattern target.");
                    }
                }
                else
                {
                    bSuccess = false;
                    LoadErrors.AddMessage("There is no target assigned to the rule being loaded.");
                }
            }

            return bSuccess;
        }

        /// <summary>
        /// Saves the selected target to the specified rule
        /// </summary>
        /// <returns>True = Success, False = Failure</returns>
        public override bool SaveDetailsToRule(SimpleRule SourceRule,
            ref RuleDetailSaveErrorManager SaveErrors)
        {
            // Expects AreRuleDetailsValid to have passed. A checked box whose combo has no
            // selection gives a null SelectedValue, which ToString cannot be called on. If both
            // boxes are checked, App takes priority.
            bool bSuccess = true;

            if (SourceRule.Target != null)
            {
                if (chkGrilleApp.Checked)
                {
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrilleApp;
                    SourceRule.Target.AnswerValue =
                        cbxGrilleApp.SelectedValue.ToString();
                }
                else if (chkGrillePattern.Checked)
                {
                    SourceRule.Target.Type = SimpleRuleQuestionTypes.GrillePattern;
                    SourceRule.Target.AnswerValue =
                        cbxGrillePattern.SelectedValue.ToString();
                }
                else
                {
                    bSuccess = false;
                    SaveErrors.AddMessage("The grille target type is not specified.");
                }
            }
            else
            {
                bSuccess = false;
                SaveErrors.AddMessage("There is no target assigned to the rule that is to be saved.");
            }
            return bSuccess;
        }
        #endregion
    }
}
