using System;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    /// <summary>
    /// This control represents an action that will modify a drawing parameter's value.
    /// </summary>
    public partial class DrawingParameterValueActionControl : BaseControl
    {
        #region Events

        /// <summary>
        /// A change in the selected source parameter has taken place.
        /// </summary>
        public event System.EventHandler SourceParameterChanged;

        /// <summary>
        /// Raised on every CheckedChanged of the three modification radios, so one switch between
        /// them fires it twice: once for the unchecked radio and once for the checked one.
        /// </summary>
        public event EventHandler ValueModificationTypeChanged;

        #endregion

        #region Fields

        /// <summary>
        /// The drawing parameter that will provide the base for updates to be performed.
        /// </summary>
        private ADrawingParametricParameter oSourceParameter;

        #endregion

        #region Ctors

        /// <summary>
        /// Default cosntructor.
        /// </summary>
        public DrawingParameterValueActionControl()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Properties

        /// <summary>
        /// The source parameter that will the determine what options are available to the user.
        /// </summary>
        /// <remarks>If the source parameter is a float, then all options are available.</remarks>
        /// <remarks>If the source parameter is a string, then only setting a static value.</remarks>
        public ADrawingParametricParameter SourceParameter
        {
            get
            {
                //Return the control's source parameter.
                return this.oSourceParameter;
            }
            set
            {
                //See if the new parameter is different from the one already assigned.
                if (this.oSourceParameter != value)
                {
                    //Save the new parameter to the control
                    this.oSourceParameter = value;

                    //Perform an on source parameter changed
                    this.OnSourceParameterChanged();
                }
            }
        }

        #endregion

        #region Overrides

        /// <summary>
        /// The type of rule detail that this control represents.
        /// </summary>
        public override RuleDetailControlTypes Type
        {
            get
            {
                return RuleDetailControlTypes.Action;
            }
        }

        /// <summary>
        /// This method will provide integrity checks on the details given by the user in relation to this rule.<br/>
        /// If there are any problems, then the <paramref name="ValidationErrors"/> will be populated with messages indicating where the problems are.
        /// </summary>
        /// <param name="SourceRule">The base rule object that will be checked for validity.</param>
        /// <param name="ValidationErrors">The messages that cover the problems with the rule.</param>
        /// <returns>False if there are problems with the details input by the user.</returns>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            // Every check runs and adds its own message instead of returning at the first failure,
            // so the user sees all problems at once.
            bool bResult = true;
            // Only a scratch target for TryParse; the parsed numbers are not kept.
            double dValue = 0;

            //Check to make sure that an value modification option has been selected.
            if (this.radSetValue.Checked == false && this.radIncreaseValue.Checked == false && this.radMultiplyValue.Checked == false)
            {
                // Nothing is checked by default, so a new rule fails here until the user picks
                // one.
                ValidationErrors.AddMessage("Need to select an action option.");
                bResult = false;
            }

            //Check to see if we should round the result of the action.
            if (this.chkRoundResult.Checked == true)
            {
                //Make sure we have a selected direction
                if (this.cbxRoundingDirection.SelectedValue == null)
                {
                    // The rounding checks run whenever the box is ticked, even when the rounding
                    // panel is hidden for a string parameter.
                    ValidationErrors.AddMessage("Need to specify a rounding direction.");
                    bResult = false;
                }

                //Check to make sure that we have a value to round to
                if (this.tbxRoundingPrecision.Text.Length > 0)
                {
                    //Make sure the value is a number
                    if (Double.TryParse(this.tbxRoundingPrecision.Text, out dValue) == false)
                    {
                        ValidationErrors.AddMessage("The rounding precision value needs to be in numeric format.");
                        bResult = false;
                    }
                }
                else
                {
                    // An empty precision gets its own message rather than the numeric-format one.
                    ValidationErrors.AddMessage("Need to specify a precision value to round to.");
                    bResult = false;
                }
            }

            //Check to make sure that there is a value lookup type selection
            if (this.radStandardValue.Checked == false)
            {
                // Standard Value is the only lookup option, so leaving it unchecked is always an
                // error.
                ValidationErrors.AddMessage("Need to select a value option.");
                bResult = false;
            }

            //See if we are doing a standard value
            if (this.radStandardValue.Checked == true)
            {
                //See if there is any data in the value
                if (this.tbxStandardValue.Text.Length > 0)
                {
                    //See if the source parameter has been assigned
                    if (this.SourceParameter != null)
                    {
                        //See if the value needs to be numeric
                        if (this.SourceParameter.ValueType == ParametricParameterValueTypes.NumericValue)
                        {
                            //Make sure the value is a number
                            if (Double.TryParse(this.tbxStandardValue.Text, out dValue) == false)
                            {
                                // String parameters accept any non-empty text; only Float values
                                // must parse as a double.
                                ValidationErrors.AddMessage("The standard value needs to be in numeric format.");
                                bResult = false;
                            }
                        }
                    }
                    else
                    {
                        //Set the result as false and post an error
                        bResult = false;
                        // Without a source parameter the value type is unknown, so the text cannot
                        // be judged.
                        ValidationErrors.AddMessage("Cannot validate value as no source parameter has been provided.");
                    }
                }
                else
                {
                    // Empty text fails for both string and float parameters.
                    ValidationErrors.AddMessage("Need to specify a standard value for the parameter's value.");
                    bResult = false;
                }
            }

            return bResult;
        }
        /// <summary>
        /// Load the rule's details into the control.
        /// </summary>
        /// <param name="SourceRule">The rule to pull the data from.</param>
        /// <param name="LoadErrors">The load errors encountered while trying to load the rule.</param>
        /// <returns>True if the rule's details had a complete load.</returns>
        /// <remarks>If the details have been loaded off-cycle, this method will cause a double load.</remarks>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            // The rule's action and value are loaded separately; a missing source parameter still
            // lets the action radio load.
            bool bResult = true;

            //Pull the action from the rule
            switch (SourceRule.Action)
            {
                // Any other action leaves all three radios as they were.
                case SRActions.Set:
                    this.radSetValue.Checked = true;
                    break;
                case SRActions.PlusEquals:
                    this.radIncreaseValue.Checked = true;
                    break;
                case SRActions.TimesEquals:
                    this.radMultiplyValue.Checked = true;
                    break;
            }

            //See if we have a source parameter
            if (this.SourceParameter != null)
            {
                //Determine what kind of value the source parameter will have
                switch (this.SourceParameter.ValueType)
                {
                    case ParametricParameterValueTypes.StringValue:
                        //Set the standard value options.
                        this.radStandardValue.Checked = true;
                        // The cast assumes the rule is a SetParameterValueDrawingRule and throws
                        // an InvalidCastException otherwise. The source parameter must be set
                        // before this call so the right value field is read.
                        this.tbxStandardValue.Text = ((SetParameterValueDrawingRule)SourceRule).StringValue;

                        break;
                    case ParametricParameterValueTypes.NumericValue:
                        //Set the standard value options
                        this.radStandardValue.Checked = true;
                        // The float is shown with the current culture's ToString, the same culture
                        // double.Parse uses on save.
                        this.tbxStandardValue.Text = ((SetParameterValueDrawingRule)SourceRule).FloatValue.ToString();

                        break;
                }
            }
            else
            {
                //Set the result as false after posting a fail reaaosn
                bResult = false;
                // The action radios may already be set above even though the load is reported as
                // incomplete.
                LoadErrors.AddMessage("There is no source parameter specified.  Cannot load the rule's value.");
            }
            return bResult;
        }

        /// <summary>
        /// A save has be invoked at the control level for the rule this control represents.<br/>
        /// Since there are no sub-levels to this control, it needs to update it's details to the rule supplied.
        /// </summary>
        /// <param name="SourceRule">The source rule to update.</param>
        /// <param name="SaveErrors">The collection of errors that were encountered during the save process.</param>
        /// <returns>True if the rule was saved completely.</returns>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            // The action is written to the rule before the value; a failure in one part does not
            // stop the other.
            bool bResult = true;

            //Setup the source rule's action
            if (this.radSetValue.Checked == true)
                SourceRule.Action = SRActions.Set;
            else if (this.radIncreaseValue.Checked == true)
                SourceRule.Action = SRActions.PlusEquals;
            else if (this.radMultiplyValue.Checked == true)
                SourceRule.Action = SRActions.TimesEquals;
            else
            {
                // The rule's previous action stays in place when no radio is checked.
                bResult = false;
                SaveErrors.AddMessage("An action type needs to be selected.");
            }

            //See if we have a source parameter
            if (this.SourceParameter != null)
            {
                //Determine what kind of value the source parameter will have
                switch (this.SourceParameter.ValueType)
                {
                    // Rounding settings are never written to the rule here; only the action and
                    // the standard value are saved.
                    case ParametricParameterValueTypes.StringValue:
                        //See if there will be a value lookup
                        ((SetParameterValueDrawingRule)SourceRule).StringValue = this.tbxStandardValue.Text;

                        break;
                    case ParametricParameterValueTypes.NumericValue:
                        //See if there will be a value lookup
                        ((SetParameterValueDrawingRule)SourceRule).FloatValue = double.Parse(this.tbxStandardValue.Text);

                        break;
                }
            }
            else
            {
                //Set the result as false after posting a fail reaaosn
                bResult = false;
                SaveErrors.AddMessage("There is no source parameter specified.  Cannot save the rule's value");
            }
            //Return the result
            return bResult;
        }

        #endregion

        #region Event Hosts

        /// <summary>
        /// Perform actions that are required after the source parameter has been changed.
        /// </summary>
        protected virtual void OnSourceParameterChanged()
        {
            //Update options based on the source parameter's value type
            if (this.SourceParameter != null)
            {
                // Value types other than String and Float leave the option visibility unchanged.
                switch (this.SourceParameter.ValueType)
                {
                    case ParametricParameterValueTypes.StringValue:
                        //Set the "Set..." option
                        this.radSetValue.Visible = true;

                        //Hide the "Increase" and "Multiply" options
                        this.radIncreaseValue.Visible = false;
                        this.radMultiplyValue.Visible = false;
                        // Hiding a radio does not uncheck it, so an Increase or Multiply choice
                        // made for a float parameter is unchecked here as well.
                        this.radIncreaseValue.Checked = false;
                        this.radMultiplyValue.Checked = false;

                        //Hide the rounding options
                        this.pnlRoundingOptions.Visible = false;

                        break;
                    case ParametricParameterValueTypes.NumericValue:
                        //Set the "Set...", "Increase...", and "Multiply..." options
                        this.radSetValue.Visible = true;
                        this.radIncreaseValue.Visible = true;
                        this.radMultiplyValue.Visible = true;

                        //Show the rounding options
                        this.pnlRoundingOptions.Visible = true;

                        break;
                }
            }

            //Fire any events subscribed to the event
            if (this.SourceParameterChanged != null)
            {
                // Subscribers are notified even when the new parameter is null.
                this.SourceParameterChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Perform actions that are required after the value lookup options have been changed.
        /// </summary>
        protected virtual void OnValueLookupOptionChanged()
        {
            //Hide all the panels
            this.pnlStandardValue.Visible = false;

            //See if we need to show the standard value
            if (this.radStandardValue.Checked == true)
                this.pnlStandardValue.Visible = true;
        }

        /// <summary>
        /// Perform actions that are required after the value modification type has been changed.
        /// </summary>
        protected virtual void OnValueModificationTypeChanged()
        {
            //Invoke any subscribed events
            if (this.ValueModificationTypeChanged != null)
                this.ValueModificationTypeChanged(this, new EventArgs());
        }

        /// <summary>
        /// Occurs after the standard value has been changed.
        /// </summary>
        protected virtual void OnStandardValueChanged()
        {
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Left empty, so the standard value text is never rejected on focus loss; the numeric
        /// checks happen only in AreRuleDetailsValid.
        /// </summary>
        private void tbxStandardValue_Validating(object sender, CancelEventArgs e)
        {
        }

        private void tbxStandardValue_Validated(object sender, EventArgs e)
        {
            // Validated fires only after Validating was not cancelled.
            this.OnStandardValueChanged();
        }

        private void radStandardValue_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueLookupOptionChanged();
        }

        private void radSetValue_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueModificationTypeChanged();
        }

        private void radIncreaseValue_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueModificationTypeChanged();
        }

        private void radMultiplyValue_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueModificationTypeChanged();
        }

        #endregion
    }
}
