/*
 * Edits the value action of a BOM rule through a WinForms control. The action has a modification
 * type (set, increase, prefix and so on), one of four value sources (literal text, lookup table,
 * lookup function with an argument grid, or custom function) and optional rounding by direction
 * and precision. The lookup and function lists are BindingLists exposed through read-only
 * properties and bound to the comboboxes and the argument grid; ReloadCustomFunctions refills the
 * custom function list from CoreRoutines. LoadRuleDetails copies a SimpleRule, cast to BOMRule,
 * into the controls, AreRuleDetailsValid checks them, and SaveDetailsToRule writes them back. Most
 * control changes go through a protected On... method that raises a matching public event, and
 * some of these also change the UI: they show the panel for the chosen source, enable the rounding
 * fields or rebuild the argument rows. Argument values live only in grid cells, so they are saved
 * by name and reapplied whenever the rows are rebuilt.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    /// <summary>
    /// Action to allow the user to specify the value for the BOM
    /// </summary>
    public partial class BOMValueActionControl : BaseControl
    {
        #region Events
        //Events
        public event EventHandler RoundResultChanged;
        public event EventHandler RoundingDirectionChanged;
        public event EventHandler RoundingPrecisionChanged;
        public event EventHandler ValueModificationTypeChanged;
        public event EventHandler ValueLookupTypeChanged;
        public event EventHandler StandardValueChanged;
        public event EventHandler SelectedTableLookupChanged;
        public event EventHandler SelectedFunctionLookupChanged;
        /// <summary>
        /// Raised after every argument cell change, including the one caused when the question list
        /// is refreshed for a newly chosen window.
        /// </summary>
        public event EventHandler FunctionLookupArgumentValueChanged;
        public event EventHandler SelectedCustomFunctionChanged;
        /// <summary>
        /// Handlers run synchronously inside OnAddEditTableLookupClicked, before the previous table
        /// selection is restored, so any edits they make to AvailableTableLookups are already in
        /// place when the restore happens.
        /// </summary>
        public event EventHandler AddEditTableLookupClicked;
        #endregion

        /// <summary>
        /// Function argument values loaded from the rule, reapplied when the control loads
        /// </summary>
        private object[] oLoadedValues;

        #region Properties

        /// <summary>
        /// Available Table Lookups
        /// </summary>
        /// <value>A List(KeyValuePair(string, string)) of Key = Lookup Name, Value = Lookup ID</value>
        public BindingList<KeyValuePair<string, string>> AvailableTableLookups
        {
            // Returns the same list instance that cbxTableLookups is bound to, so items a caller
            // adds or removes show up in the combobox straight away.
            get { return oAvailableTableLookups; }
        }
        /// <summary>
        /// Created once and never replaced (the property has no setter), which keeps the combobox
        /// binding pointing at the live list.
        /// </summary>
        private BindingList<KeyValuePair<string, string>> oAvailableTableLookups = new BindingList<KeyValuePair<string, string>>();

        /// <summary>
        /// Available Function Lookups
        /// </summary>
        /// <value>A List(KeyValuePair(string, string)) of Key = Lookup Name, Value = Lookup ID</value>
        public BindingList<KeyValuePair<string, string>> AvailableFunctionLookups
        {
            // Bound to cbxFunctionLookups; each Value is the ID string passed to
            // CoreRoutines.GetBOMVirtualFunctionParameters and later parsed with int.Parse in
            // SaveDetailsToRule.
            get { return oAvailableFunctionLookups; }
        }
        private BindingList<KeyValuePair<string, string>> oAvailableFunctionLookups = new BindingList<KeyValuePair<string, string>>();

        /// <summary>
        /// Available Function Parameters
        /// </summary>
        /// <value>A List(KeyValuePair(string, List(string))) of Key = Parameter Name, Value = Available Parameters</value>
        public BindingList<KeyValuePair<string, BindingList<string>>> CurrentAvailableFunctionParameters
        {
            // Each pair becomes one grid row: the Key is shown in clmArgumentName, and the Value
            // list becomes the choices of that row's combobox cell, or the row gets a text cell
            // when the list is empty.
            get { return oCurrentAvailableFunctionParameters; }
        }
        /// <summary>
        /// Cleared and refilled by OnSelectedFunctionLookupChanged every time the selected lookup
        /// function changes, which rebuilds every grid row.
        /// </summary>
        private BindingList<KeyValuePair<string, BindingList<string>>> oCurrentAvailableFunctionParameters = new BindingList<KeyValuePair<string, BindingList<string>>>();

        /// <summary>
        /// Available Custom Functions
        /// </summary>
        /// <value>A List(KeyValuePair(string, string)) of Key = Function Name, Value = Function ID</value>
        public BindingList<KeyValuePair<string, string>> AvailableCustomFunctions
        {
            // Refilled by ReloadCustomFunctions; each Value is an ID string that SaveDetailsToRule
            // parses into CustomValueFunctionID.
            get { return oAvailableCustomFunctions; }
        }
        private BindingList<KeyValuePair<string, string>> oAvailableCustomFunctions = new BindingList<KeyValuePair<string, string>>();

        /// <summary>
        /// Rule Detail Control Type
        /// </summary>
        /// <value>RuleDetailControlTypes.Action</value>
        public override RuleDetailControlTypes Type
        {
            // Fixed to Action whatever the rule's contents are.
            get { return RuleDetailControlTypes.Action; }
        }
        #endregion

        #region Constructor
        /// <summary>
        /// Constructor
        /// </summary>
        public BOMValueActionControl() :
            base()
        {
            // Must run first because it creates every control the statements below configure.
            InitializeComponent();

            //Setup the rounding types combobox
            BindingList<KeyValuePair<string, RoundingDirections>> oRoundTypesDS = new BindingList<KeyValuePair<string, RoundingDirections>>();
            // Only three directions are offered; RoundingDirections.None is kept for "no
            // rounding", which is how LoadRuleDetails and SaveDetailsToRule encode an unchecked
            // Round Result box.
            oRoundTypesDS.Add(new KeyValuePair<string, RoundingDirections>("Nearest", RoundingDirections.Nearest));
            oRoundTypesDS.Add(new KeyValuePair<string, RoundingDirections>("Up", RoundingDirections.Up));
            oRoundTypesDS.Add(new KeyValuePair<string, RoundingDirections>("Down", RoundingDirections.Down));
            this.cbxRoundingDirection.DisplayMember = "Key";
            this.cbxRoundingDirection.ValueMember = "Value";
            // With ValueMember set to "Value", SelectedValue returns the RoundingDirections enum
            // itself, which SaveDetailsToRule casts directly and LoadRuleDetails assigns directly.
            this.cbxRoundingDirection.DataSource = oRoundTypesDS;

            //Set up the table lookup combobox
            this.cbxTableLookups.DisplayMember = "Key";
            this.cbxTableLookups.ValueMember = "Value";
            // SelectedValue yields the lookup ID string (the pair's Value), which is why
            // LoadRuleDetails assigns IDs with ToString() and SaveDetailsToRule reads them back
            // with int.Parse.
            this.cbxTableLookups.DataSource = this.AvailableTableLookups;

            //Set up the custom function combobox
            this.cbxCustomFunctions.DisplayMember = "Key";
            this.cbxCustomFunctions.ValueMember = "Value";
            // Same Key/Value scheme as the table lookups: the name is shown and the ID string is
            // the SelectedValue.
            this.cbxCustomFunctions.DataSource = this.AvailableCustomFunctions;

            //Set up the function lookup combobox
            this.cbxFunctionLookups.DisplayMember = "Key";
            this.cbxFunctionLookups.ValueMember = "Value";
            // Changing the selection here raises SelectedIndexChanged, which rebuilds the argument
            // grid through OnSelectedFunctionLookupChanged.
            this.cbxFunctionLookups.DataSource = this.AvailableFunctionLookups;

            //Set up the function lookup argument DGV
            this.dgvLookupFunctionArguments.AutoGenerateColumns = false;
            // Only the name column is bound to a property; clmArgumentValue has no
            // DataPropertyName, so argument values are held in the cells alone and disappear when
            // the rows are rebuilt. AutoGenerateColumns is false so that only the two designer
            // columns appear.
            this.dgvLookupFunctionArguments.Columns["clmArgumentName"].DataPropertyName = "Key";
            this.dgvLookupFunctionArguments.DataSource = this.CurrentAvailableFunctionParameters;

            // The switches in LoadRuleDetails and SaveDetailsToRule match these items by their
            // literal text, such as "Set the value to...".
            this.cbValueModificationType.Items.AddRange(ValueModificationTypes.Values("BOM"));
        }
        #endregion
        /// <summary>
        /// Reload the custom functions
        /// </summary>
        public override void ReloadCustomFunctions()
        {
            // The selection is stored by ID because clearing the bound list below drops the
            // current selection.
            String sPreviouslySelected = null;
            if (this.cbxCustomFunctions.SelectedValue != null)
                sPreviouslySelected = (String)this.cbxCustomFunctions.SelectedValue;

            // Clearing the data source also empties cbxCustomFunctions.
            this.AvailableCustomFunctions.Clear();

            // The first argument limits the list to BOM value action functions.
            foreach (KeyValuePair<String, String> kvp in CoreRoutines.GetCustomFunctions(CustomFunctionTypes.BOMValueAction, 0))
            {
                this.AvailableCustomFunctions.Add(kvp);
                // Reselects the item whose ID matches the earlier selection. If that ID is no
                // longer in the new list, nothing is reselected and the combobox keeps whatever
                // selection the binding gives it.
                if (sPreviouslySelected != null && kvp.Value == sPreviouslySelected)
                    this.cbxCustomFunctions.SelectedItem = kvp;
            }
        }

        #region Event Handlers
        /// <summary>
        /// Event Handler for round result checkbox changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void chkRoundResult_CheckedChanged(object sender, EventArgs e)
        {
            // Besides raising RoundResultChanged, OnRoundResultChanged enables or disables the
            // direction and precision fields.
            this.OnRoundResultChanged();
        }

        /// <summary>
        /// Event Handler for standard value radio button changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radStandardValue_CheckedChanged(object sender, EventArgs e)
        {
            // All four radio buttons share panel5, so a switch unchecks one and checks another and
            // CheckedChanged fires twice; OnValueLookupTypeChanged reads the current Checked
            // states each time, so both calls give the same result.
            this.OnValueLookupTypeChanged();
        }

        /// <summary>
        /// Event Handler for table lookup radio button changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radTableLookup_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueLookupTypeChanged();
        }

        /// <summary>
        /// Event Handler for function lookup radion button changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void radFunctionLookup_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueLookupTypeChanged();
        }

        private void radCustomFunction_CheckedChanged(object sender, EventArgs e)
        {
            this.OnValueLookupTypeChanged();
        }

        /// <summary>
        /// Event Handler for table lookups combobox selected change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxTableLookups_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedTableLookupChanged();
        }

        /// <summary>
        /// Event Handler for function lookups combobox selected change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxFunctionLookups_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Triggers a full rebuild of the argument rows for the newly chosen function.
            this.OnSelectedFunctionLookupChanged();
        }

        /// <summary>
        /// Event Handler for custom functions combobox selected change
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxCustomFunctions_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedCustomFunctionChanged();
        }

        /// <summary>
        /// Reloads the function arguments and reapplies the loaded argument values (otherwise the Function Lookup reverts back to index 0)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BOMValueActionControl_Load(object sender, EventArgs e)
        {
            // Rebuilds the argument rows for whatever function is currently selected. Every
            // combobox cell is defaulted to its first item, and values are then restored by name
            // from the old rows.
            OnSelectedFunctionLookupChanged();

            // Saved values are reapplied only when the count matches exactly, e.g. three saved
            // arguments against three rows; with a different count the rows keep the values the
            // rebuild gave them.
            if (oLoadedValues != null && this.dgvLookupFunctionArguments.Rows.Count == oLoadedValues.Length)
            {
                for (int i = 0; i < this.dgvLookupFunctionArguments.Rows.Count; i++)
                {
                    //If the current cell has a bunch of options, set the value.  Otherwise (it's a textbox), just set the value
                    KeyValuePair<String, BindingList<String>> kvpValues = (KeyValuePair<String, BindingList<String>>)this.dgvLookupFunctionArguments.Rows[i].DataBoundItem;
                    // Rows with a list of choices take the saved value only if it is still one of
                    // the choices and are cleared to null otherwise; text rows take the saved
                    // value unchanged.
                    if (kvpValues.Value.Count > 0)
                    {
                        if (((KeyValuePair<String, BindingList<String>>)this.dgvLookupFunctionArguments.Rows[i].DataBoundItem).Value.Contains(oLoadedValues[i].ToString()))
                            this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = oLoadedValues[i];
                        else
                            this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = null;
                    }
                    else
                        this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = oLoadedValues[i];
                }
            }
        }

        /// <summary>
        /// Event Handler for standard textbox text changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void tbxStandardValue_TextChanged(object sender, EventArgs e)
        {
            // Fires on every keystroke, so listeners see each intermediate text.
            this.OnStandardValueChanged();
        }

        /// <summary>
        /// Event Handler for changing the rounding direction
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void cbxRoundingDirection_SelectedIndexChanged(object sender, EventArgs e)
        {
            // SelectedValue at this point is a RoundingDirections value because of the binding set
            // up in the constructor.
            this.OnRoundingDirectionChanged();
        }

        /// <summary>
        /// Event handler for arguement param valued chnaged
        /// There's a special case that we need to update the question answer lists for the window when we change the question
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvLookupFunctionArguments_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            //Special case:  window and question both selected, and the window is in the first spot.
            if (this.cbxFunctionLookups.SelectedValue != null &&
                this.dgvLookupFunctionArguments[e.ColumnIndex, e.RowIndex].Value != null &&
                e.RowIndex == 0 &&
                this.dgvLookupFunctionArguments[e.ColumnIndex, e.RowIndex] is DataGridViewComboBoxCell &&
                ((DataGridViewComboBoxCell)this.dgvLookupFunctionArguments[e.ColumnIndex, e.RowIndex]).Items.Contains(this.dgvLookupFunctionArguments[e.ColumnIndex, e.RowIndex].Value))
            {
                // The function is identified below by its display name (the Key), not by its ID.
                KeyValuePair<String, String> FunctionLookup = (KeyValuePair<String, String>)this.cbxFunctionLookups.SelectedItem;
                String sFunctionName = FunctionLookup.Key;

                String sSelectedGroup = this.dgvLookupFunctionArguments[e.ColumnIndex, e.RowIndex].Value.ToString();
                BindingList<String> oQuestions;
                String sParamName = string.Empty;
                DataGridViewComboBoxCell oCell;
                // Only these six display names get their question list refreshed; any other
                // function skips straight to raising the argument-changed event.
                switch (sFunctionName)
                {
                    //Window + Question Get Functions
                    case "Get Question Current Answer Display Name (Window)":
                    case "Get Question Current Answer Backend Name (Window)":
                    case "Get Question String Value (Window)":
                    case "Get Question Float Value (Window)":
                    case "Get Wrapping Question Current Answer Display Name":
                    case "Get Wrapping Question Current Answer Backend Name":
                        // For these functions row 1 is the question argument; its name is reused
                        // so the replacement row keeps the same label.
                        sParamName = this.dgvLookupFunctionArguments.Rows[1].Cells["clmArgumentName"].Value.ToString();

                        // Fetches the questions belonging to the group or window chosen in row 0.
                        oQuestions = new BindingList<String>(CoreRoutines.GetQuestionsForGroup(sFunctionName, sSelectedGroup));

                        // Remove and Add replace the bound pair for row 1 with a new pair that has
                        // the same name and the group's questions. Add appends to the end, so for
                        // a two-argument function the new pair becomes row 1 again.
                        this.CurrentAvailableFunctionParameters.Remove((KeyValuePair<String, BindingList<String>>)this.dgvLookupFunctionArguments.Rows[1].DataBoundItem);
                        this.CurrentAvailableFunctionParameters.Add(new KeyValuePair<String, BindingList<String>>(sParamName, oQuestions));

                        // e.ColumnIndex is the value column, since the condition above required a
                        // combobox cell there. The new row's cell comes from the combobox column's
                        // template, so the cast holds.
                        oCell = (DataGridViewComboBoxCell)this.dgvLookupFunctionArguments[e.ColumnIndex, 1];
                        oCell.DataSource = ((KeyValuePair<string, BindingList<string>>)this.dgvLookupFunctionArguments.Rows[1].DataBoundItem).Value;
                        // The first question becomes the default; an empty question list leaves
                        // the cell unset. Setting the value raises CellValueChanged again, but for
                        // row 1, so the refresh condition fails and only the event is raised.
                        if (oCell.Items.Count > 0)
                            oCell.Value = oCell.Items[0];
                        
                        break;
                }
            }

            // Raised for every cell change, whether or not the question refresh ran.
            this.OnFunctionLookupArgumentValueChanged();
        }

        private void tbxRoundingPrecision_Validated(object sender, EventArgs e)
        {
            // Raised on Validated, i.e. once focus has left the box and validation has passed, not
            // on each keystroke.
            this.OnRoundingPrecisionChanged();
        }

        private void tbxRoundingPrecision_Validating(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Event Handler for add/edit button clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnAddEditTableLookups_Click(object sender, EventArgs e)
        {
            // OnAddEditTableLookupClicked keeps the current table selection across the handlers it
            // calls.
            this.OnAddEditTableLookupClicked();
        }

        private void cbValueModificationType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The selected item is one of the strings added in the constructor; the mapping to
            // SRActions happens only in SaveDetailsToRule.
            this.OnValueModificationTypeChanged();
        }

        /// <summary>
        /// Event Handler for editing a control that's in the function argument grid
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void dgvLookupFunctionArguments_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            // Only combobox editors are hooked; text cells show a TextBox, so cb is null for them.
            ComboBox cb = e.Control as ComboBox;
            if (cb != null)
            {
                // The grid reuses its editing control from cell to cell, so removing the handler
                // before adding it stops a second subscription from stacking up on each edit.
                cb.SelectedValueChanged -= new EventHandler(DataGridComboBox_SelectionChanged);
                cb.SelectedValueChanged += new EventHandler(DataGridComboBox_SelectionChanged);
            }
        }

        /// <summary>
        /// Event Handler for datagridview combobox cell's selected value changed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DataGridComboBox_SelectionChanged(object sender, EventArgs e)
        {
            // Writes the chosen item into the first selected cell as soon as the editor's
            // selection changes, without waiting for the edit to commit. This raises
            // CellValueChanged right away, which can trigger the window/question refresh. With
            // EditOnEnter the selected cell is the one being edited.
            if (((ComboBox)sender).SelectedValue != null)
                this.dgvLookupFunctionArguments.SelectedCells[0].Value = ((ComboBox)sender).SelectedValue;
        }
        #endregion

        #region Control and Rule Validation Methods
        /// <summary>
        /// Check to make sure that the specificed values within the control are valid
        /// </summary>
        /// <param name="ValidationErrors">List of any errors found</param>
        /// <returns>True if the values are correct, false otherwise</returns>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            // Every check runs and adds its own message, so the caller gets all problems at once
            // instead of only the first.
            bool bValid = true;

            if (this.cbValueModificationType.SelectedItem == null)
            {
                ValidationErrors.AddMessage("Need to select an action option.");
                bValid = false;
            }

            // Direction and precision are checked only when rounding is on; when it is off,
            // SaveDetailsToRule stores None and 0 without reading them.
            if (this.chkRoundResult.Checked)
            {
                //no rounding direction
                if (this.cbxRoundingDirection.SelectedValue == null)
                {
                    ValidationErrors.AddMessage("Need to specify a rounding direction.");
                    bValid = false;
                }

                // Uses the current culture, like Double.Parse in SaveDetailsToRule: "0.25" passes,
                // "abc" gets the numeric-format message, and an empty box gets the
                // missing-precision message.
                if (this.tbxRoundingPrecision.Text.Length > 0)
                {
                    double d = 0;
                    
                    //Precision not a number
                    if (!double.TryParse(this.tbxRoundingPrecision.Text, out d))
                    {
                        ValidationErrors.AddMessage("The rounding precision value needs to be in numeric format.");
                        bValid = false;
                    }
                }
                else //no rounding precision
                {
                    ValidationErrors.AddMessage("Need to specify a precision value to round to.");
                    bValid = false;
                }
            }

            // The designer starts with radStandardValue checked, so this message appears only if
            // code clears all four buttons.
            if (!this.radStandardValue.Checked && !this.radTableLookup.Checked && !this.radFunctionLookup.Checked && !this.radCustomFunction.Checked)
            {
                ValidationErrors.AddMessage("Need to select a value option.");
                bValid = false;
            }

            //No standard value
            if (this.radStandardValue.Checked && this.tbxStandardValue.Text.Length <= 0)
            {
                ValidationErrors.AddMessage("Need to specify a standard value.");
                bValid = false;
            }

            //No table lookup selected
            if (this.radTableLookup.Checked && this.cbxTableLookups.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to specify a table lookup.");
                bValid = false;
            }

            if (this.radFunctionLookup.Checked)
            {
                //No function lookup selected
                if (this.cbxFunctionLookups.SelectedValue == null)
                {
                    ValidationErrors.AddMessage("Need to specify a function lookup.");
                    bValid = false;
                }

                //Make sure that all of the parameters for the function have some argument value
                foreach (DataGridViewRow dr in this.dgvLookupFunctionArguments.Rows)
                {
                    if (dr.Cells["clmArgumentValue"].Value == null ||
                        dr.Cells["clmArgumentValue"].Value.ToString().Length <= 0)
                    {
                        ValidationErrors.AddMessage("Need to specify a value for the " + dr.Cells["clmArgumentName"].Value.ToString() + " argument.");
                        bValid = false;
                    }
                    else
                    {
                        String sTemp = dr.Cells["clmArgumentValue"].Value.ToString();
                        Double dTemp;

                        // These numeric checks go by argument name alone, for any function;
                        // SaveDetailsToRule checks the same names only for
                        // DecreaseWindowDimensionValue and IncreaseWindowDimensionValue.
                        if (dr.Cells["clmArgumentName"].Value.ToString() == "Decrease Value" && sTemp.Length > 0 && !Double.TryParse(sTemp, out dTemp))
                        {
                            bValid = false;
                            ValidationErrors.AddMessage("Decrease Value must be numeric.");
                        }

                        if (dr.Cells["clmArgumentName"].Value.ToString() == "Increase Value" && sTemp.Length > 0 && !Double.TryParse(sTemp, out dTemp))
                        {
                            bValid = false;
                            ValidationErrors.AddMessage("Increase Value must be numeric.");
                        }
                    }
                }
            }

            //No custom function selected
            if (this.radCustomFunction.Checked && this.cbxCustomFunctions.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to specify a custom function.");
                bValid = false;
            }

            // False if any check above failed.
            return bValid;
        }

        /// <summary>
        /// Loads the SimpleRule's details into the control
        /// </summary>
        /// <param name="SourceRule"></param>
        /// <param name="LoadErrors"></param>
        /// <returns></returns>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            // Nothing in this method sets bValid to false, so it always returns true.
            bool bValid = true;
            
            //Set the value modification
            switch (SourceRule.Action)
            {
                case SRActions.Set:
                    this.cbValueModificationType.SelectedItem = "Set the value to...";
                    break;
                case SRActions.PlusEquals:
                    this.cbValueModificationType.SelectedItem = "Increase the value by...";
                    break;
                case SRActions.MinusEquals:
                    this.cbValueModificationType.SelectedItem = "Decrease the value by...";
                    break;
                case SRActions.TimesEquals:
                    this.cbValueModificationType.SelectedItem = "Multiply the value by...";
                    break;
                case SRActions.DivideEquals:
                    this.cbValueModificationType.SelectedItem = "Divide the value by...";
                    break;
                case SRActions.ConcatenateA2B:
                    this.cbValueModificationType.SelectedItem = "Suffix the value with...";
                    break;
                case SRActions.ConcatenateB2A:
                    this.cbValueModificationType.SelectedItem = "Prefix the value with...";
                    break;
            }            

            //Set the value 
            BOMRule oBOMRule = (BOMRule)SourceRule;
            // Only one value source is loaded, checked in this order: non-empty standard value,
            // then table ID, then function ID, then custom function ID. An ID counts as set only
            // when greater than zero, which fits the -1 written by SaveDetailsToRule for unused
            // sources.
            if (oBOMRule.StandardValue != null && oBOMRule.StandardValue.Length > 0)
            {
                this.radStandardValue.Checked = true;
                this.tbxStandardValue.Text = oBOMRule.StandardValue;
            }
            else if (oBOMRule.LookupTableID > 0)
            {
                this.radTableLookup.Checked = true;
                // Assigned as a string because the combobox values are ID strings; each radio
                // change also shows the matching panel through OnValueLookupTypeChanged.
                this.cbxTableLookups.SelectedValue = oBOMRule.LookupTableID.ToString();
            }
            else if (oBOMRule.VirtualFunctionID > 0)
            {
                this.radFunctionLookup.Checked = true;
                // When this changes the selection, SelectedIndexChanged rebuilds the argument rows
                // for this function, and the row count checked just below comes from that rebuild.
                this.cbxFunctionLookups.SelectedValue = oBOMRule.VirtualFunctionID.ToString();

                //Load the function arguments
                if (oBOMRule.VirtualFunctionArgs != null && oBOMRule.VirtualFunctionArgs.Length > 0 && this.dgvLookupFunctionArguments.Rows.Count == oBOMRule.VirtualFunctionArgs.Length)
                {
                    // Kept so BOMValueActionControl_Load can apply the same values again after it
                    // rebuilds the rows.
                    oLoadedValues = new object[this.dgvLookupFunctionArguments.Rows.Count];

                    for (int i = 0; i < this.dgvLookupFunctionArguments.Rows.Count; i++)
                    {
                        oLoadedValues[i] = oBOMRule.VirtualFunctionArgs[i];

                        //If the current cell has a bunch of options, set the value.  Otherwise (it's a textbox), just set the value
                        KeyValuePair<String, BindingList<String>> kvpValues = (KeyValuePair<String, BindingList<String>>)this.dgvLookupFunctionArguments.Rows[i].DataBoundItem;
                        // Same rule as in the Load handler: a list row keeps a saved value only if
                        // it is one of the allowed choices, and a text row takes it unchanged.
                        if (kvpValues.Value.Count > 0)
                        {
                            if (((KeyValuePair<String, BindingList<String>>)this.dgvLookupFunctionArguments.Rows[i].DataBoundItem).Value.Contains(oBOMRule.VirtualFunctionArgs[i]))
                                this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = oBOMRule.VirtualFunctionArgs[i];
                            else
                                this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = null;
                        }
                        else
                            this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = oBOMRule.VirtualFunctionArgs[i];
                    }
                }
            }
            else if (oBOMRule.CustomValueFunctionID > 0)
            {
                this.radCustomFunction.Checked = true;
                this.cbxCustomFunctions.SelectedValue = oBOMRule.CustomValueFunctionID.ToString();
            }

            //Set the rounding directions
            if (oBOMRule.RoundingDirection != RoundingDirections.None)
            {
                this.chkRoundResult.Checked = true;
                this.cbxRoundingDirection.SelectedValue = oBOMRule.RoundingDirection;
                // Written with the current culture, e.g. 0.5 becomes "0.5", which Double.Parse in
                // SaveDetailsToRule reads back as the same number.
                this.tbxRoundingPrecision.Text = oBOMRule.RoundingPrecision.ToString();
            }

            return bValid;
        }
        #endregion
        /// <summary>
        /// Saves the control's constraint definition to the passed SimpleRule
        /// </summary>
        /// <param name="SourceRule">The SimpleRule to save the definition to</param>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            // Set to false only by the selection and numeric-argument checks below; rounding parse
            // errors are not caught here.
            bool bValid = true;

            //Set the value modification
            switch (this.cbValueModificationType.SelectedItem.ToString())
            {
                case "Set the value to...":
                    SourceRule.Action = SRActions.Set;
                    break;
                case "Increase the value by...":
                    SourceRule.Action = SRActions.PlusEquals;
                    break;
                case "Decrease the value by...":
                    SourceRule.Action = SRActions.MinusEquals;
                    break;
                case "Multiply the value by...":
                    SourceRule.Action = SRActions.TimesEquals;
                    break;
                case "Divide the value by...":
                    SourceRule.Action = SRActions.DivideEquals;
                    break;
                case "Suffix the value with...":
                    SourceRule.Action = SRActions.ConcatenateA2B;
                    break;
                case "Prefix the value with...":
                    SourceRule.Action = SRActions.ConcatenateB2A;
                    break;
            }

            //Set the value
            BOMRule oBOMRule = (BOMRule)SourceRule;

            // All four value sources are reset first so that only the chosen one stays set.
            // LoadRuleDetails reads "" and -1 as unset.
            oBOMRule.StandardValue = "";
            oBOMRule.LookupTable = null;
            oBOMRule.LookupTableID = -1;
            oBOMRule.VirtualFunction = null;
            oBOMRule.VirtualFunctionID = -1;
            oBOMRule.VirtualFunctionArgs = null;
            oBOMRule.CustomValueFunction = null;
            oBOMRule.CustomValueFunctionID = -1;

            if (this.radStandardValue.Checked)
            {
                oBOMRule.StandardValue = this.tbxStandardValue.Text;
            }
            else if (this.radTableLookup.Checked)
            {
                if (this.cbxTableLookups.SelectedValue != null)
                {
                    // Parses the ID string from the combobox, e.g. "12" becomes 12; the display
                    // name is stored alongside it in the BOMLookupTable.
                    oBOMRule.LookupTableID = int.Parse(this.cbxTableLookups.SelectedValue.ToString());
                    oBOMRule.LookupTable = new BOMLookupTable(oBOMRule.LookupTableID, ((KeyValuePair<string, string>)cbxTableLookups.SelectedItem).Key);
                }
                else
                {
                    bValid = false;
                    SaveErrors.AddMessage("There is no table lookup selected.");
                }
            }
            else if (this.radFunctionLookup.Checked)
            {
                if (this.cbxFunctionLookups.SelectedValue != null)
                {
                    oBOMRule.VirtualFunctionID = int.Parse(this.cbxFunctionLookups.SelectedValue.ToString());
                    // The definition name comes from CoreRoutines by ID, while the display name
                    // comes from the selected item.
                    oBOMRule.VirtualFunction = new BOMVirtualFunction(
                            oBOMRule.VirtualFunctionID,
                            ((KeyValuePair<string, string>)this.cbxFunctionLookups.SelectedItem).Key,
                            CoreRoutines.GetBOMVirtualFunctionDefinitionName(oBOMRule.VirtualFunctionID));

                    //Set the argument values
                    oBOMRule.VirtualFunctionArgs = new string[this.dgvLookupFunctionArguments.Rows.Count];
                    // One string is stored per grid row, in row order, which is the order
                    // LoadRuleDetails relies on when it matches VirtualFunctionArgs[i] to row i.
                    for (int i = 0; i < this.dgvLookupFunctionArguments.Rows.Count; i++)
                    {
                        Object oValue = this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value;
                        // Empty cells are saved as "" and other values are trimmed, e.g. " 2.5 "
                        // becomes "2.5".
                        String sValue = oValue == null ? String.Empty : oValue.ToString().Trim();
                        oBOMRule.VirtualFunctionArgs[i] = sValue;

                        // Applies only to this function's "Decrease Value" argument. Non-numeric
                        // text blanks the cell, adds a save error and makes the method return
                        // false.
                        if (oBOMRule.VirtualFunction.FunctionName == "DecreaseWindowDimensionValue")
                        {
                            if (this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentName"].Value.ToString() == "Decrease Value")
                            {
                                if (sValue.Length > 0)
                                {
                                    Double d = 0;
                                    if (!Double.TryParse(sValue, out d))
                                    {
                                        this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = "";
                                        bValid = false;
                                        SaveErrors.AddMessage("Decrease Value must be numeric.");
                                    }
                                }
                            }
                        }
                        // Same handling for the "Increase Value" argument of
                        // IncreaseWindowDimensionValue.
                        if (oBOMRule.VirtualFunction.FunctionName == "IncreaseWindowDimensionValue")
                        {
                            if (this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentName"].Value.ToString() == "Increase Value")
                            {
                                if (sValue.Length > 0)
                                {
                                    Double d = 0;
                                    if (!Double.TryParse(sValue, out d))
                                    {
                                        this.dgvLookupFunctionArguments.Rows[i].Cells["clmArgumentValue"].Value = "";
                                        bValid = false;
                                        SaveErrors.AddMessage("Increase Value must be numeric.");
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    bValid = false;
                    SaveErrors.AddMessage("There is no function lookup selected.");
                }
            }
            else if (this.radCustomFunction.Checked)
            {
                if (this.cbxCustomFunctions.SelectedValue != null)
                {
                    oBOMRule.CustomValueFunctionID = int.Parse(this.cbxCustomFunctions.SelectedValue.ToString());
                    oBOMRule.CustomValueFunction = new CustomFunction(oBOMRule.CustomValueFunctionID, ((KeyValuePair<string, string>)cbxCustomFunctions.SelectedItem).Key, CustomFunctionTypes.BOMValueAction);
                }
                else
                {
                    bValid = false;
                    SaveErrors.AddMessage("There is no custom function selected.");
                }
            }

            //Set the rounding amounts
            if (this.chkRoundResult.Checked)
            {
                // Both reads need valid input: a selected direction for the cast and numeric
                // precision text for Double.Parse, which AreRuleDetailsValid checks when rounding
                // is on.
                oBOMRule.RoundingDirection = (RoundingDirections)this.cbxRoundingDirection.SelectedValue;
                oBOMRule.RoundingPrecision = Double.Parse(this.tbxRoundingPrecision.Text);
            }
            else
            {
                // None and 0 together stand for "no rounding", which LoadRuleDetails recognises
                // through the None check.
                oBOMRule.RoundingDirection = RoundingDirections.None;
                oBOMRule.RoundingPrecision = 0;
            }

            return bValid;
        }
        #region Private Methods
        protected virtual void OnRoundResultChanged()
        {
            // The enabled state follows the checkbox; the designer starts both fields disabled,
            // matching an unchecked box.
            if (this.chkRoundResult.Checked)
            {
                this.cbxRoundingDirection.Enabled = true;
                this.tbxRoundingPrecision.Enabled = true;
            }
            else
            {
                this.cbxRoundingDirection.Enabled = false;
                this.tbxRoundingPrecision.Enabled = false;
            }

            if (RoundResultChanged != null)
                RoundResultChanged(this, new EventArgs());
        }

        protected virtual void OnRoundingDirectionChanged()
        {
            if (RoundingDirectionChanged != null)
                RoundingDirectionChanged(this, new EventArgs());
        }

        protected virtual void OnRoundingPrecisionChanged()
        {
            if (RoundingPrecisionChanged != null)
                RoundingPrecisionChanged(this, new EventArgs());
        }

        protected virtual void OnValueModificationTypeChanged()
        {
            if (ValueModificationTypeChanged != null)
                ValueModificationTypeChanged(this, new EventArgs());
        }

        protected virtual void OnValueLookupTypeChanged()
        {
            // All four panels are hidden first, so exactly one is visible afterwards when a radio
            // button is checked, and none when none is.
            this.pnlStandardValue.Visible = false;
            this.pnlTableLookup.Visible = false;
            this.pnlFunctionLookup.Visible = false;
            this.pnlCustomFunctions.Visible = false;

            // After showing its panel, the matching change event is raised too, so listeners pick
            // up the newly active source's current value.
            if (this.radStandardValue.Checked)
            {
                this.pnlStandardValue.Visible = true;
                this.OnStandardValueChanged();
            }
            else if (this.radTableLookup.Checked)
            {
                this.pnlTableLookup.Visible = true;
                this.OnSelectedTableLookupChanged();
            }
            else if (this.radFunctionLookup.Checked)
            {
                this.pnlFunctionLookup.Visible = true;
                this.OnSelectedFunctionLookupChanged();
            }
            else if (this.radCustomFunction.Checked)
            {
                this.pnlCustomFunctions.Visible = true;
                OnSelectedCustomFunctionChanged();
            }

            if (ValueLookupTypeChanged != null)
                ValueLookupTypeChanged(this, new EventArgs());
        }

        protected virtual void OnStandardValueChanged()
        {
            if (StandardValueChanged != null)
                StandardValueChanged(this, new EventArgs());
        }

        protected virtual void OnSelectedTableLookupChanged()
        {
            if (SelectedTableLookupChanged != null)
                SelectedTableLookupChanged(this, new EventArgs());
        }

        protected virtual void OnSelectedFunctionLookupChanged()
        {
            //Attempt to save any of the current values
            Dictionary<String, Object> dicValues = new Dictionary<string, Object>();
            // The value column is unbound, so the current values are saved by argument name before
            // the rows are thrown away.
            foreach (DataGridViewRow dr in this.dgvLookupFunctionArguments.Rows)
            {
                // Dictionary.Add throws on a repeated key, so two rows with the same argument name
                // and non-null values would raise an ArgumentException here.
                if (dr.Cells["clmArgumentValue"].Value != null)
                    dicValues.Add(dr.Cells["clmArgumentName"].Value.ToString(), dr.Cells["clmArgumentValue"].Value);
            }

            //Reload the arguments
            this.CurrentAvailableFunctionParameters.Clear();

            // With no function selected the grid stays empty, but SelectedFunctionLookupChanged is
            // still raised below.
            if (this.cbxFunctionLookups.SelectedValue != null)
            {
                // Each parameter comes with its allowed values; an empty array means free text.
                foreach (KeyValuePair<String, String[]> kvp in CoreRoutines.GetBOMVirtualFunctionParameters(this.cbxFunctionLookups.SelectedValue.ToString()))
                    this.CurrentAvailableFunctionParameters.Add(new KeyValuePair<String, BindingList<String>>(kvp.Key, new BindingList<String>(kvp.Value)));

                foreach (DataGridViewRow dr in this.dgvLookupFunctionArguments.Rows)
                {
                    //Let's set up the value lists for any DataGridView CoboBoxes that we want
                    KeyValuePair<String, BindingList<String>> kvpValues = (KeyValuePair<String, BindingList<String>>)dr.DataBoundItem;
                    // A row with choices gets its combobox cell bound to the list and defaulted to
                    // the first choice, e.g. ["Left", "Right"] starts at "Left"; a row without
                    // choices has its cell replaced by a text cell.
                    if (kvpValues.Value.Count > 0)
                    {
                        ((DataGridViewComboBoxCell)dr.Cells["clmArgumentValue"]).DataSource = ((KeyValuePair<String, BindingList<String>>)dr.DataBoundItem).Value;
                        if (((DataGridViewComboBoxCell)dr.Cells["clmArgumentValue"]).Items.Count > 0)
                            ((DataGridViewComboBoxCell)dr.Cells["clmArgumentValue"]).Value = ((DataGridViewComboBoxCell)dr.Cells["clmArgumentValue"]).Items[0];
                        
                    }
                    else
                        dr.Cells["clmArgumentValue"] = new DataGridViewTextBoxCell();
                }

                //Let's try and select the previously added values
                foreach (KeyValuePair<String, Object> kvp in dicValues)
                {
                    foreach (DataGridViewRow dr in this.dgvLookupFunctionArguments.Rows)
                    {
                        if (kvp.Key == dr.Cells["clmArgumentName"].Value.ToString())
                        {
                            KeyValuePair<String, BindingList<String>> kvpValues = (KeyValuePair<String, BindingList<String>>)dr.DataBoundItem;
                            if (kvpValues.Value.Count > 0)
                            {
                                if (((KeyValuePair<String, BindingList<String>>)dr.DataBoundItem).Value.Contains(kvp.Value.ToString()))
                                    dr.Cells["clmArgumentValue"].Value = kvp.Value;
                            }
                            else
                                dr.Cells["clmArgumentValue"].Value = kvp.Value;

                            // Only the first row with a matching name receives the value.
                            break;
                        }
                    }
                }
            }

            if (SelectedFunctionLookupChanged != null)
                SelectedFunctionLookupChanged(this, new EventArgs());
        }

        protected virtual void OnSelectedCustomFunctionChanged()
        {
            if (SelectedCustomFunctionChanged != null)
                SelectedCustomFunctionChanged(this, new EventArgs());
        }

        protected virtual void OnFunctionLookupArgumentValueChanged()
        {
            if (FunctionLookupArgumentValueChanged != null)
                FunctionLookupArgumentValueChanged(this, new EventArgs());
        }

        protected virtual void OnAddEditTableLookupClicked()
        {
            String sTempHold = null;
            // Only a string selection is kept, which is the ID string from the binding.
            if (this.cbxTableLookups.SelectedValue is String)
                sTempHold = (String)this.cbxTableLookups.SelectedValue;

            if (AddEditTableLookupClicked != null)
                AddEditTableLookupClicked(this, new EventArgs());

            // Reselects the earlier table by ID once the handlers have finished, in case they
            // changed the bound list.
            if (sTempHold != null)
                this.cbxTableLookups.SelectedValue = sTempHold;
        }
        #endregion
    }
}
