/*
 * Edits the action half of a pricing rule: which property is changed and how, where the operand
 * comes from (a typed number or one of five lookup sources), an optional multiplier and adder for
 * looked-up values, and optional rounding. The constructor binds every drop-down to a list, and
 * Initialize loads the price book's custom functions and actions into two of those lists.
 * LoadRuleDetails copies a PricingRule into the controls, AreRuleDetailsValid checks the controls,
 * and SaveDetailsToRule writes them back. SaveDetailsToRule parses text and casts selections
 * without checking, so validation should pass before it is called. Each control's change handler
 * calls an On... method, which shows, hides or enables dependent controls and then raises the
 * matching public event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    public partial class PricingValueActionControl : BaseControl
    {
        /// <summary>
        /// The combo boxes are bound to these same instances and the public getters return them, so
        /// adding to or clearing a list changes its drop-down at once. Keys are display names and
        /// Values are IDs held as strings, which SaveDetailsToRule turns back into numbers with
        /// int.Parse. Nothing in this class adds to the price mod, custom variable or lookup table
        /// lists; they are filled through their properties.
        /// </summary>
        private BindingList<KeyValuePair<string, string>> oAvailablePriceMods = new BindingList<KeyValuePair<string, string>>();
        private BindingList<KeyValuePair<string, string>> oAvailableCustomVariables = new BindingList<KeyValuePair<string, string>>();
        private BindingList<KeyValuePair<string, string>> oAvailableLookupTables = new BindingList<KeyValuePair<string, string>>();
        /// <summary>
        /// Refilled by ReloadCustomFunctions with action-type custom functions for the current
        /// price book; bound to cbxCustomFunction.
        /// </summary>
        private BindingList<KeyValuePair<string, string>> oAvailableCustomFunctions = new BindingList<KeyValuePair<string, string>>();
        /// <summary>
        /// Refilled by ReloadCustomFunctions with pricing custom actions; bound to cboCustActions,
        /// which is shown only for the "Run custom action..." modification type.
        /// </summary>
        private BindingList<KeyValuePair<string, string>> oAvailableCustomActions = new BindingList<KeyValuePair<string, string>>();
        /// <summary>
        /// Unlike the string-keyed lists, the Value here is the RoundingDirections enum, so
        /// cbxRoundingDirection.SelectedValue can be cast straight to that enum when saving.
        /// </summary>
        private BindingList<KeyValuePair<string, RoundingDirections>> oAvailableRoundingDirections = new BindingList<KeyValuePair<string, RoundingDirections>>();
        /// <summary>
        /// Price book whose custom functions and actions are loaded. It stays 0 until Initialize
        /// runs, and LoadRuleDetails compares it with the rule's price book to decide whether to
        /// reload.
        /// </summary>
        private int m_iPriceBookID;

        /// <summary>
        /// Sets up static choices and data bindings; the price-book-specific lists stay empty until
        /// Initialize or LoadRuleDetails is called.
        /// </summary>
        public PricingValueActionControl()
        {
            // Must come first: every following line sets properties on combo boxes that this call
            // creates.
            this.InitializeComponent();

            // Held only in a local, so callers cannot change the lookup types. Because ValueMember
            // is "Value", cbxValueType.SelectedValue yields the PricingValueLookupTypes enum,
            // which the switch statements below cast directly.
            BindingList<KeyValuePair<string, PricingValueLookupTypes>> Types = new BindingList<KeyValuePair<string, PricingValueLookupTypes>>();
            Types.Add(new KeyValuePair<string, PricingValueLookupTypes>("Custom Pricing Variable", PricingValueLookupTypes.CustomPricingVariable));
            Types.Add(new KeyValuePair<string, PricingValueLookupTypes>("Custom Value Function", PricingValueLookupTypes.CustomValueFunction));
            Types.Add(new KeyValuePair<string, PricingValueLookupTypes>("Existing Price Mod", PricingValueLookupTypes.ExistingPriceMod));
            Types.Add(new KeyValuePair<string, PricingValueLookupTypes>("Pricing Variable", PricingValueLookupTypes.PricingVariable));
            Types.Add(new KeyValuePair<string, PricingValueLookupTypes>("Table Lookup", PricingValueLookupTypes.TableLookup));

            // The standard pricing variables are fixed and kept only locally. The selected value
            // is the PricingStandardVariables enum itself, so LoadRuleDetails can assign
            // Rule.ValueStandardPricingVariable to SelectedValue without conversion.
            BindingList<KeyValuePair<string, PricingStandardVariables>> PricingVariables = new BindingList<KeyValuePair<string, PricingStandardVariables>>();
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Call Height", PricingStandardVariables.CallHeight));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Call Width", PricingStandardVariables.CallWidth));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Frame Height", PricingStandardVariables.FrameHeight));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Frame Width", PricingStandardVariables.FrameWidth));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Glass Height", PricingStandardVariables.GlassHeight));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Glass Width", PricingStandardVariables.GlassWidth));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Gothic Lites", PricingStandardVariables.GothicLites));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Radius Lites", PricingStandardVariables.RadiusLites));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Rectangle Lites", PricingStandardVariables.RectangleLites));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Spider Lites", PricingStandardVariables.SpiderLites));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Spoke Lites", PricingStandardVariables.SpokeLites));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Total Lites", PricingStandardVariables.TotalLites));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Mull Thickness", PricingStandardVariables.MullThickness));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Wrapping Height (All Units)", PricingStandardVariables.WrappingHeightAllUnits));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Wrapping Width (All Units)", PricingStandardVariables.WrappingWidthAllUnits));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Sub-Unit Face", PricingStandardVariables.PlatformUnitComboledFace));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Sub-Unit Height", PricingStandardVariables.PlatformUnitComboledHeight));
            PricingVariables.Add(new KeyValuePair<string, PricingStandardVariables>("Sub-Unit Width", PricingStandardVariables.PlatformUnitComboledWidth));

            // Entries are shown in the order they are added, so "Nearest" appears first in the
            // rounding direction drop-down.
            this.AvailableRoundingDirections.Add(new KeyValuePair<string, RoundingDirections>("Nearest", RoundingDirections.Nearest));
            this.AvailableRoundingDirections.Add(new KeyValuePair<string, RoundingDirections>("Up", RoundingDirections.Up));
            this.AvailableRoundingDirections.Add(new KeyValuePair<string, RoundingDirections>("Down", RoundingDirections.Down));

            // Display and value members are set before DataSource so that the binding uses them
            // from the start; the same order is followed for every combo box below.
            this.cbxValueType.DisplayMember = "Key";
            this.cbxValueType.ValueMember = "Value";
            this.cbxValueType.DataSource = Types;

            this.cbxExistingPriceMods.DisplayMember = "Key";
            this.cbxExistingPriceMods.ValueMember = "Value";
            // Bound to the shared list rather than a copy, so price mods added later through
            // AvailablePriceMods appear without rebinding.
            this.cbxExistingPriceMods.DataSource = this.AvailablePriceMods;

            this.cbxPricingVariable.DisplayMember = "Key";
            this.cbxPricingVariable.ValueMember = "Value";
            this.cbxPricingVariable.DataSource = PricingVariables;

            this.cbxCustomPricingVariable.DisplayMember = "Key";
            this.cbxCustomPricingVariable.ValueMember = "Value";
            this.cbxCustomPricingVariable.DataSource = this.AvailableCustomVariables;

            this.cbxTableLookup.DisplayMember = "Key";
            this.cbxTableLookup.ValueMember = "Value";
            this.cbxTableLookup.DataSource = this.AvailableLookupTables;

            this.cbxCustomFunction.DisplayMember = "Key";
            this.cbxCustomFunction.ValueMember = "Value";
            this.cbxCustomFunction.DataSource = this.AvailableCustomFunctions;

            this.cboCustActions.DisplayMember = "Key";
            this.cboCustActions.ValueMember = "Value";
            this.cboCustActions.DataSource = this.AvailableCustomActions;

            this.cbxRoundingDirection.DisplayMember = "Key";
            this.cbxRoundingDirection.ValueMember = "Value";
            this.cbxRoundingDirection.DataSource = this.AvailableRoundingDirections;

            // Unlike the other combo boxes, this one holds plain items rather than a bound list.
            // LoadRuleDetails selects items and SaveDetailsToRule matches them by exact text, so
            // those string literals have to agree with what Values("Pricing") returns.
            this.cbModificationType.Items.AddRange(ValueModificationTypes.Values("Pricing"));
        }

        /// <summary>Raised when the value modification type is changed.</summary>
        public event EventHandler ValueModificationTypeChanged;
        /// <summary>Raised when the value lookup type is changed.</summary>
        public event EventHandler ValueLookupTypeChanged;
        /// <summary>Raised when the standard value is changed.</summary>
        public event EventHandler StandardValueChanged;
        /// <summary>Raised when the pricing value lookup is changed.</summary>
        public event EventHandler PricingValueLookupChanged;
        /// <summary>Raised when the pricing value type is changed.</summary>
        public event EventHandler PricingValueTypeChanged;
        /// <summary>Raised when the multiply value option is changed.</summary>
        public event EventHandler MultiplyValueOptionChanged;
        /// <summary>Raised when the increase-decrease value option is changed.</summary>
        public event EventHandler IncreaseDecreaseValueOptionChanged;
        /// <summary>Raised when the multiply value is changed.</summary>
        public event EventHandler MultiplyValueChanged;
        /// <summary>Raised when the increase-decrease value is changed.</summary>
        public event EventHandler IncreaseDecreaseValueChanged;
        /// <summary>Raised when the selected existing price mod is changed.</summary>
        public event EventHandler SelectedExistingPriceModChanged;
        /// <summary>Raised when the selected pricing variable is changed.</summary>
        public event EventHandler SelectedPricingVariableChanged;
        /// <summary>Raised when the selected custom pricing variable is changed.</summary>
        public event EventHandler SelectedCustomPricingVariableChanged;
        /// <summary>Raised when the selected table lookup is changed.</summary>
        public event EventHandler SelectedTableLookupChanged;
        /// <summary>Raised when the selected custom function is changed.</summary>
        public event EventHandler SelectedCustomFunctionChanged;
        /// <summary>Raised when the round result state is changed.</summary>
        public event EventHandler RoundResultStateChanged;
        /// <summary>Raised when the rounding direction is changed.</summary>
        public event EventHandler RoundingDirectionChanged;
        /// <summary>Raised when the rounding precision is changed.</summary>
        public event EventHandler RoundingPrecisionChanged;

        /// <summary>Gets a reference to the list of available existing price mods.</summary>
        public BindingList<KeyValuePair<string, string>> AvailablePriceMods { get { return this.oAvailablePriceMods; } }
        /// <summary>Gets a reference to the list of available custom pricing variables.</summary>
        public BindingList<KeyValuePair<string, string>> AvailableCustomVariables { get { return this.oAvailableCustomVariables; } }
        /// <summary>Gets a reference to the list of available table lookups.</summary>
        public BindingList<KeyValuePair<string, string>> AvailableLookupTables { get { return this.oAvailableLookupTables; } }
        /// <summary>Gets a reference to the list of available custom functions.</summary>
        public BindingList<KeyValuePair<string, string>> AvailableCustomFunctions { get { return this.oAvailableCustomFunctions; } }
        /// <summary>Gets a reference to the list of available custom actions.</summary>
        public BindingList<KeyValuePair<string, string>> AvailableCustomActions { get { return this.oAvailableCustomActions; } }
        /// <summary>Gets a reference to the list of available rounding directions.</summary>
        public BindingList<KeyValuePair<string, RoundingDirections>> AvailableRoundingDirections { get { return this.oAvailableRoundingDirections; } }

        /// <summary>Gets a value indicating the type of rule details this control provides.</summary>
        public override RuleDetailControlTypes Type { get { return RuleDetailControlTypes.Action; } }

        /// <summary>Prepares the control for use.</summary>
        public void Initialize(int PriceBookID)
        {
            // Stored before the reload because ReloadCustomFunctions reads m_iPriceBookID to
            // choose which functions to fetch.
            this.m_iPriceBookID = PriceBookID;
            this.ReloadCustomFunctions();
        }

        /// <summary>
        /// Refills the custom function and custom action lists from CoreRoutines for the current
        /// price book and keeps the user's earlier choice in each list if that ID is still present.
        /// </summary>
        public override void ReloadCustomFunctions()
        {
            // The selected ID is captured before Clear, because clearing the bound list discards
            // the combo box's selection.
            string SelectedAction = null;
            if (this.cbxCustomFunction.SelectedValue != null)
            {
                SelectedAction = ((string)this.cbxCustomFunction.SelectedValue);
            }


            this.AvailableCustomFunctions.Clear();
            // Each entry is added and then compared by Value, which is the ID string. For example,
            // if "12" was selected and the new list contains ("Markup", "12"), that entry is
            // reselected. If the ID is gone, the selection is whatever the binding picks.
            foreach (KeyValuePair<string, string> CF in CoreRoutines.GetCustomFunctions(CustomFunctionTypes.Action, this.m_iPriceBookID))
            {
                this.AvailableCustomFunctions.Add(CF);
                // The null check keeps an empty prior selection from matching anything.
                if (SelectedAction != null && CF.Value == SelectedAction)
                {
                    cbxCustomFunction.SelectedItem = CF;
                }
            }

            // The variable is reset so that the custom function ID captured above cannot be
            // matched against custom actions.
            SelectedAction = null;
            if (this.cboCustActions.SelectedValue != null)
            {
                SelectedAction = ((string)this.cboCustActions.SelectedValue);
            }
            this.AvailableCustomActions.Clear();
            // Same refresh-and-reselect pattern as above, using the PricingCustomAction function
            // type and the custom action list.
            foreach (KeyValuePair<string, string> CF in CoreRoutines.GetCustomFunctions(CustomFunctionTypes.PricingCustomAction, this.m_iPriceBookID))
            {
                this.AvailableCustomActions.Add(CF);
                if (SelectedAction != null && CF.Value == SelectedAction)
                {
                    this.cboCustActions.SelectedItem = CF;
                }
            }
        }

        /// <summary>
        /// Abstract function to be implemented by derived classes to check saving capabilities of the controls
        ///     This is done to catch errors BEFORE saving actually occurs
        /// </summary>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            // Every check runs and adds its own message instead of stopping at the first failure,
            // so the user sees all problems at once; the result is false if any check failed.
            bool IsValid = true;

            // cbModificationType is not data-bound, so SelectedItem stays null until the user or
            // LoadRuleDetails picks an item.
            if (this.cbModificationType.SelectedItem == null)
            {
                ValidationErrors.AddMessage("Need to select an action option.");
                IsValid = false;
            }

            // pnlCustomAction is shown only by OnValueModificationTypeChanged for "Run custom
            // action...", so an action is required only in that mode.
            if (this.pnlCustomAction.Visible)
            {
                if (this.cboCustActions.SelectedItem == null)
                {
                    ValidationErrors.AddMessage("Need to select an action option.");
                    IsValid = false;
                }
            }

            // Rounding fields are checked only when rounding is on. A precision of "0.05" passes,
            // an empty box gives the missing-value message, and "abc" gives the numeric-format
            // message.
            if (this.chkRoundResult.Checked == true)
            {
                if (this.cbxRoundingDirection.SelectedValue == null)
                {
                    ValidationErrors.AddMessage("Need to specify a rounding direction.");
                    IsValid = false;
                }

                if (this.tbxRoundingPrecision.Text.Length > 0)
                {
                    // The parsed number is discarded; only whether the text parses matters here,
                    // and SaveDetailsToRule parses it again.
                    double iVal = 0;
                    if (double.TryParse(this.tbxRoundingPrecision.Text, out iVal) == false)
                    {
                        ValidationErrors.AddMessage("The rounding precision value needs to be in numeric format.");
                        IsValid = false;
                    }
                }
                else
                {
                    ValidationErrors.AddMessage("Need to specify a precision value to round to.");
                    IsValid = false;
                }
            }

             //if not showing the value panel - skip, because the value doesn't apply
            if (this.radStandardValue.Checked == false && this.radPricingValueLookup.Checked == false && this.panel5.Visible == true)
            {
                // panel5 holds the two value radio buttons and is hidden for custom actions and
                // shown otherwise by OnValueModificationTypeChanged. When it is hidden, a missing
                // value choice is not an error, and control falls to the else branch.
                ValidationErrors.AddMessage("Need to select a value option.");
                IsValid = false;
            }
            else
            {
                // The else branch still checks whichever radio button is currently checked,
                // whether or not panel5 is visible.
                if (this.radStandardValue.Checked == true)
                {
                    // Empty text and non-numeric text get different messages; SaveDetailsToRule
                    // calls Double.Parse on this same text.
                    if (tbxStandardValue.Text.Length > 0)
                    {
                        double iVal = 0;
                        if (double.TryParse(tbxStandardValue.Text, out iVal) == false)
                        {
                            ValidationErrors.AddMessage("The standard value needs to be in numeric format.");
                            IsValid = false;
                        }
                    }
                    else
                    {
                        ValidationErrors.AddMessage("Need to specify a standard value.");
                        IsValid = false;
                    }
                }
                else if (this.radPricingValueLookup.Checked == true)
                {
                    // SelectedValue is null when nothing is selected, for example when no item has
                    // been chosen.
                    if (this.cbxValueType.SelectedValue == null)
                    {
                        ValidationErrors.AddMessage("Need to specify a value lookup type.");
                        IsValid = false;
                    }
                    else
                    {
                        // Only the combo box for the chosen lookup type must have a selection. An
                        // empty source list, such as AvailablePriceMods before the caller fills
                        // it, leaves SelectedValue null and produces the message for that type.
                        switch ((PricingValueLookupTypes)this.cbxValueType.SelectedValue)
                        {
                            case PricingValueLookupTypes.ExistingPriceMod:
                                if (this.cbxExistingPriceMods.SelectedValue == null)
                                {
                                    ValidationErrors.AddMessage("Need to specify an existing price mod.");
                                    IsValid = false;
                                }
                                break;
                            case PricingValueLookupTypes.PricingVariable:
                                if (this.cbxPricingVariable.SelectedValue == null)
                                {
                                    ValidationErrors.AddMessage("Need to specify a pricing variable.");
                                    IsValid = false;
                                }
                                break;
                            case PricingValueLookupTypes.CustomPricingVariable:
                                if (this.cbxCustomPricingVariable.SelectedValue == null)
                                {
                                    ValidationErrors.AddMessage("Need to specify a custom pricing variable.");
                                    IsValid = false;
                                }
                                break;
                            case PricingValueLookupTypes.TableLookup:
                                if (this.cbxTableLookup.SelectedValue == null)
                                {
                                    ValidationErrors.AddMessage("Need to specify a table lookup.");
                                    IsValid = false;
                                }
                                break;
                            case PricingValueLookupTypes.CustomValueFunction:
                                if (this.cbxCustomFunction.SelectedValue == null)
                                {
                                    ValidationErrors.AddMessage("Need to specify a custom function.");
                                    IsValid = false;
                                }
                                break;
                        }
                    }

                    // Multiplier and adder are checked only in lookup mode, matching
                    // SaveDetailsToRule, which reads them only in that mode.
                    if (this.chkMultiplyValue.Checked == true)
                    {
                        if (this.tbxMultiplyValue.Text.Length > 0)
                        {
                            double iVal = 0;
                            if (double.TryParse(this.tbxMultiplyValue.Text, out iVal) == false)
                            {
                                ValidationErrors.AddMessage("The multiply value needs to be in numeric format.");
                                IsValid = false;
                            }
                        }
                        else
                        {
                            ValidationErrors.AddMessage("Need to specify a multiplication value.");
                            IsValid = false;
                        }
                    }

                    // The same empty-or-numeric rule applies to the adder, which may be negative
                    // to decrease the value.
                    if (this.chkIncreaseDecreaseValue.Checked == true)
                    {
                        if (this.tbxAdderValue.Text.Length > 0)
                        {
                            double iVal = 0;
                            if (double.TryParse(this.tbxAdderValue.Text, out iVal) == false)
                            {
                                ValidationErrors.AddMessage("The adder value needs to be in numeric format.");
                                IsValid = false;
                            }
                        }
                        else
                        {
                            ValidationErrors.AddMessage("Need to specify a adder value.");
                            IsValid = false;
                        }
                    }
                }
            }

            // No parsed values are kept; saving reads the controls again.
            return IsValid;
        }

        /// <summary>
        /// Copies a PricingRule into the controls. The direct cast throws InvalidCastException if
        /// SourceRule is another SimpleRule type. Returns true in every path shown.
        /// </summary>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            bool Successful = true;

            
            // The cast result is used for the pricing-specific fields, and SourceRule is used for
            // Action and the custom action ID, which belong to the base type.
            PricingRule Rule = (PricingRule)SourceRule;

            // The lists are reloaded only when the price book differs, so the lists hold this
            // rule's functions before the IDs below are selected in them.
            if(this.m_iPriceBookID != Rule.PriceBookID)
            {
                this.Initialize(Rule.PriceBookID);
            }

            // Each SRActions value maps to one item text. Setting SelectedItem raises
            // SelectedIndexChanged, so OnValueModificationTypeChanged runs here and sets panel
            // visibility and rebuilds cboProperty before the value fields are loaded.
            switch (SourceRule.Action)
            {
                case SRActions.Set:
                    {
                        cbModificationType.SelectedItem = "Set the value to...";
                        break;
                    }
                case SRActions.PlusEquals:
                    {
                        cbModificationType.SelectedItem = "Increase the value by...";
                        break;
                    }
                case SRActions.MinusEquals:
                    {
                        cbModificationType.SelectedItem = "Decrease the value by...";
                        break;
                    }
                case SRActions.TimesEquals:
                    {
                        cbModificationType.SelectedItem = "Multiply the value by...";
                        break;
                    }
                case SRActions.DivideEquals:
                    {
                        cbModificationType.SelectedItem = "Divide the value by...";
                        break;
                    }
                case SRActions.SetQuantity:
                    {
                        cbModificationType.SelectedItem = "Set the quantity to...";
                        break;
                    }
                case SRActions.PlusQuantity:
                    {
                        cbModificationType.SelectedItem = "Increase the quantity by...";
                        break;
                    }
                case SRActions.MinusQuantity:
                    {
                        cbModificationType.SelectedItem = "Decrease the quantity by...";
                        break;
                    }
                case SRActions.TimesQuantity:
                    {
                        cbModificationType.SelectedItem = "Multiply the quantity by...";
                        break;
                    }
                case SRActions.DivideQuantity:
                    {
                        cbModificationType.SelectedItem = "Divide the quantity by...";
                        break;
                    }
                case SRActions.SetItemNumber:
                    {
                        cbModificationType.SelectedItem = "Set the item number to...";
                        break;
                    }
                case SRActions.RunCustAction:
                    {
                        cbModificationType.SelectedItem = "Run custom action...";
                        // The ID is converted to a string because the Values in
                        // AvailableCustomActions are strings; selecting by int would not match any
                        // item.
                        cboCustActions.SelectedValue = SourceRule.CustomActionFunctionID.ToString();
                        break;
                    }
            }

            // Any lookup source, or a multiplier, puts the control in lookup mode. An adder alone
            // does not, because standard mode also stores its value in Adder. For example, Adder 5
            // with nothing else set loads as standard value "5", while ValuePriceModID 7 with
            // Adder 2 loads as price mod 7 plus an increase of 2.
            if (
                Rule.MultiplierExists == true ||
                Rule.ValuePriceModID > 0 ||
                Rule.ValuePricingLookupID > 0 ||
                Rule.ValuePricingVariableID > 0 ||
                Rule.ValueStandardPricingVariable != PricingStandardVariables.NotSet ||
                (Rule.CustomValueFunction != null && Rule.CustomValueFunction.ID >= 0)
            )
            {
                // Checking this radio raises CheckedChanged, so OnValueLookupTypeChanged shows the
                // lookup panel before a lookup type is chosen.
                this.radPricingValueLookup.Checked = true;

                // The sources are tested in a fixed order (price mod, standard variable, custom
                // variable, table, custom function), and only the first match is shown.
                // SaveDetailsToRule clears all but one source, so a saved rule normally sets only
                // one.
                if(Rule.ValuePriceModID > 0)
                {
                    // Setting the type first raises OnPricingValueTypeChanged, which shows the
                    // matching sub-panel before its combo box is set.
                    this.cbxValueType.SelectedValue = PricingValueLookupTypes.ExistingPriceMod;
                    this.cbxExistingPriceMods.SelectedValue = Rule.ValuePriceModID.ToString();
                    // Runs after cbModificationType was set above, because
                    // OnValueModificationTypeChanged replaces cboProperty's data source, which
                    // would drop this selection.
                    this.SetPropertyComboboxValue(Rule.ValuePriceModProperty);
                }
                else if (Rule.ValueStandardPricingVariable != PricingStandardVariables.NotSet)
                {
                    this.cbxValueType.SelectedValue = PricingValueLookupTypes.PricingVariable;
                    // Assigned as the enum because that is the ValueMember type of the pricing
                    // variable list.
                    this.cbxPricingVariable.SelectedValue = Rule.ValueStandardPricingVariable;
                }
                else if (Rule.ValuePricingVariableID > 0)
                {
                    this.cbxValueType.SelectedValue = PricingValueLookupTypes.CustomPricingVariable;
                    this.cbxCustomPricingVariable.SelectedValue = Rule.ValuePricingVariableID.ToString();
                }
                else if (Rule.ValuePricingLookupID > 0)
                {
                    this.cbxValueType.SelectedValue = PricingValueLookupTypes.TableLookup;
                    this.cbxTableLookup.SelectedValue = Rule.ValuePricingLookupID.ToString();
                }
                else if (Rule.CustomValueFunction != null && Rule.CustomValueFunction.ID >= 0)
                {
                    this.cbxValueType.SelectedValue = PricingValueLookupTypes.CustomValueFunction;
                    this.cbxCustomFunction.SelectedValue = Rule.CustomValueFunction.ID.ToString();
                }

                // MultiplierExists is read instead of testing Multiplier for zero or one, so any
                // stored multiplier value is shown as long as the flag is set.
                if (Rule.MultiplierExists == true)
                {
                    this.chkMultiplyValue.Checked = true;
                    this.tbxMultiplyValue.Text = Rule.Multiplier.ToString();
                }

                // An adder of exactly 0 is treated as no adder, so the checkbox stays unchecked
                // for a rule saved with 0.
                if (Rule.Adder != 0)
                {
                    this.chkIncreaseDecreaseValue.Checked = true;
                    this.tbxAdderValue.Text = Rule.Adder.ToString();
                }
            }
            else
            {
                // With no lookup source, the standard value is read from Adder. A stored 0 leaves
                // both radio buttons in their previous state.
                if (Rule.Adder != 0)
                {
                    this.radStandardValue.Checked = true;
                    this.tbxStandardValue.Text = Rule.Adder.ToString();
                }
            }

            // RoundingDirections.None is the off marker written by SaveDetailsToRule; any other
            // direction turns rounding on and loads the stored precision.
            if (Rule.RoundingDirection != RoundingDirections.None)
            {
                this.chkRoundResult.Checked = true;
                this.cbxRoundingDirection.SelectedValue = Rule.RoundingDirection;
                this.tbxRoundingPrecision.Text = Rule.RoundingPrecision.ToString();
            }
            return Successful;
        }

        /// <summary>
        /// Writes the controls into the rule. The method assumes AreRuleDetailsValid has passed: a
        /// null modification type, an empty selection or non-numeric text makes the Parse calls or
        /// casts throw. Returns true in every path shown.
        /// </summary>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool Successful = true;

            PricingRule Rule = (PricingRule)SourceRule;

            // Matches on the item's text, so an item whose text matches no case leaves Action and
            // TargetPriceModProperty as they were.
            switch(cbModificationType.SelectedItem.ToString())
            {
                case "Set the value to...":
                {
                    SourceRule.Action = SRActions.Set;
                    // The value actions target PriceModProperties.Value, the quantity actions
                    // target Quantity, and the item number action targets ItemNumber.
                    Rule.TargetPriceModProperty = PriceModProperties.Value;
                    break;
                }
                case "Increase the value by...":
                {
                    SourceRule.Action = SRActions.PlusEquals;
                    Rule.TargetPriceModProperty = PriceModProperties.Value;
                    break;
                }
                case "Decrease the value by...":
                {
                    SourceRule.Action = SRActions.MinusEquals;
                    Rule.TargetPriceModProperty = PriceModProperties.Value;
                    break;
                }
                case "Multiply the value by...":
                {
                    SourceRule.Action = SRActions.TimesEquals;
                    Rule.TargetPriceModProperty = PriceModProperties.Value;
                    break;
                }
                case "Divide the value by...":
                {
                    SourceRule.Action = SRActions.DivideEquals;
                    Rule.TargetPriceModProperty = PriceModProperties.Value;
                    break;
                }
                case "Set the quantity to...":
                {
                    SourceRule.Action = SRActions.SetQuantity;
                    Rule.TargetPriceModProperty = PriceModProperties.Quantity;
                    break;
                }
                case "Increase the quantity by...":
                {
                    SourceRule.Action = SRActions.PlusQuantity;
                    Rule.TargetPriceModProperty = PriceModProperties.Quantity;
                    break;
                }
                case "Decrease the quantity by...":
                {
                    SourceRule.Action = SRActions.MinusQuantity;
                    Rule.TargetPriceModProperty = PriceModProperties.Quantity;
                    break;
                }
                case "Multiply the quantity by...":
                {
                    SourceRule.Action = SRActions.TimesQuantity;
                    Rule.TargetPriceModProperty = PriceModProperties.Quantity;
                    break;
                }
                case "Divide the quantity by...":
                {
                    SourceRule.Action = SRActions.DivideQuantity;
                    Rule.TargetPriceModProperty = PriceModProperties.Quantity;
                    break;
                }
                case "Set the item number to...":
                {
                    SourceRule.Action = SRActions.SetItemNumber;
                    Rule.TargetPriceModProperty = PriceModProperties.ItemNumber;
                    break;
                }
                case "Run custom action...":
                {
                    // The selected item is unboxed to get the display name, and the ID comes from
                    // SelectedValue. This branch leaves TargetPriceModProperty unchanged.
                    KeyValuePair<string, string> CustAct = (KeyValuePair<string, string>)this.cboCustActions.SelectedItem;
                    SourceRule.Action = SRActions.RunCustAction;
                    SourceRule.CustomActionFunctionID = int.Parse(cboCustActions.SelectedValue.ToString());
                    SourceRule.CustomActionFunction = new CustomFunction(SourceRule.CustomActionFunctionID,
                        CustAct.Key, CustomFunctionTypes.CustomAction);
                    break;
                }
            }

            // Every value source is reset before the chosen one is written, so switching, for
            // example, from table lookup to a pricing variable leaves no stale table ID. The -1
            // IDs and NotSet are the markers LoadRuleDetails treats as absent, since it tests IDs
            // with > 0.
            Rule.ValuePriceMod = null;
            Rule.ValuePriceModID = -1;
            Rule.ValuePricingLookup = null;
            Rule.ValuePricingLookupID = -1;
            Rule.ValuePricingVariable = null;
            Rule.ValuePricingVariableID = -1;
            Rule.ValueStandardPricingVariable = PricingStandardVariables.NotSet;
            Rule.CustomValueFunction = null;
            Rule.Adder = 0;
            Rule.MultiplierExists = false;

            // If neither radio button is checked, as can happen for a custom action whose value
            // panel is hidden, the rule keeps the reset values.
            if (radStandardValue.Checked == true)
            {
                // In standard mode the value is stored in Adder; LoadRuleDetails reads it back
                // from there. MultiplierExists stays false from the reset above.
                Rule.Adder = Double.Parse(this.tbxStandardValue.Text);
            }
            else if (radPricingValueLookup.Checked == true)
            {
                // The enum comes straight from SelectedValue; validation has already ensured it is
                // not null.
                switch ((PricingValueLookupTypes)this.cbxValueType.SelectedValue)
                {
                    case PricingValueLookupTypes.ExistingPriceMod:
                        // The price mod ID is parsed from the string Value; a non-numeric Value
                        // would make int.Parse throw.
                        Rule.ValuePriceModID = int.Parse(this.cbxExistingPriceMods.SelectedValue.ToString());
                        // Visible is false whenever an enclosing panel is hidden. In that case
                        // ValuePriceModProperty is left as it was on the rule.
                        if (this.cboProperty.Visible)
                        {
                            // cboProperty holds EnumComboBox items whose EnumValue is cast back to
                            // PriceModProperties; SetPropertyComboboxValue makes the reverse match
                            // when loading.
                            Rule.ValuePriceModProperty = (PriceModProperties)((CoreRoutines.EnumComboBox)this.cboProperty.SelectedItem).EnumValue;
                        }
                        // Only the ID and the display name are filled in on the new PriceMod.
                        Rule.ValuePriceMod = new PriceMod();
                        Rule.ValuePriceMod.ID = Rule.ValuePriceModID;
                        Rule.ValuePriceMod.Name = ((KeyValuePair<string, string>)this.cbxExistingPriceMods.SelectedItem).Key;
                        break;
                    case PricingValueLookupTypes.PricingVariable:
                        // Reads the enum from the selected item's Value; this is the same enum as
                        // SelectedValue because the list's ValueMember is "Value".
                        Rule.ValueStandardPricingVariable = ((KeyValuePair<string,PricingStandardVariables>)this.cbxPricingVariable.SelectedItem).Value;
                        break;
                    case PricingValueLookupTypes.CustomPricingVariable:
                        Rule.ValuePricingVariableID = int.Parse(this.cbxCustomPricingVariable.SelectedValue.ToString());
                        // As with price mods, only ID and Name are set on the new object.
                        Rule.ValuePricingVariable = new PricingVariable();
                        Rule.ValuePricingVariable.ID = Rule.ValuePricingVariableID;
                        Rule.ValuePricingVariable.Name = ((KeyValuePair<string, string>)this.cbxCustomPricingVariable.SelectedItem).Key;
                        break;
                    case PricingValueLookupTypes.TableLookup:
                        Rule.ValuePricingLookupID = int.Parse(this.cbxTableLookup.SelectedValue.ToString());
                        Rule.ValuePricingLookup = new PricingLookup();
                        Rule.ValuePricingLookup.ID = Rule.ValuePricingLookupID;
                        Rule.ValuePricingLookup.Name = ((KeyValuePair<string, string>)this.cbxTableLookup.SelectedItem).Key;
                        break;
                    case PricingValueLookupTypes.CustomValueFunction:
                        // The ID is parsed from the string Value and the name is taken from the
                        // display Key.
                        Rule.CustomValueFunction = new CustomFunction(
                            int.Parse(this.cbxCustomFunction.SelectedValue.ToString()),
                            ((KeyValuePair<string, string>)this.cbxCustomFunction.SelectedItem).Key,
                            CustomFunctionTypes.Action);
                        // Copies the rule's price book onto the function so the function record
                        // refers to the same book.
                        Rule.CustomValueFunction.PriceBookID = Rule.PriceBookID;
                        break;
                }

                // An unchecked adder writes 0, which LoadRuleDetails reads back as having no
                // adder.
                if (chkIncreaseDecreaseValue.Checked == true)
                {
                    Rule.Adder = Double.Parse(this.tbxAdderValue.Text);
                }
                else
                {
                    Rule.Adder = 0.0;
                }

                // Multiplier is written only when the option is checked; when unchecked, the flag
                // is false and Multiplier keeps its old number, which LoadRuleDetails ignores.
                if (this.chkMultiplyValue.Checked == true)
                {
                    Rule.MultiplierExists = true;
                    Rule.Multiplier = Double.Parse(this.tbxMultiplyValue.Text);
                }
                else
                {
                    Rule.MultiplierExists = false;
                }
            }

            // For example, direction Up with precision text "0.25" stores Up and 0.25.
            if (chkRoundResult.Checked)
            {
                Rule.RoundingDirection = (RoundingDirections)this.cbxRoundingDirection.SelectedValue;
                Rule.RoundingPrecision = double.Parse(this.tbxRoundingPrecision.Text);
            }
            else
            {
                // None with precision 0 marks rounding as off, which LoadRuleDetails checks
                // through RoundingDirection alone.
                Rule.RoundingDirection = RoundingDirections.None;
                Rule.RoundingPrecision = 0;
            }

            return Successful;
        }

        /// <summary>Sets the value of the cboProperty instance stored by its PriceModProperties value.</summary>
        /// <remarks>This should be used instead of using the direct databindings as the underlying ValueMember is a string value not the enum - therefore cannot search it</remarks>
        private void SetPropertyComboboxValue(PriceModProperties PropertyValue)
        {
            // Searches cboProperty by enum value, comparing each EnumComboBox item's EnumValue. If
            // nothing matches, the current selection is left as it is.
            foreach (var aComboItem in this.cboProperty.Items)
            {
                if (  PropertyValue.Equals( (PriceModProperties)((CoreRoutines.EnumComboBox)aComboItem).EnumValue )  )
                {
                    this.cboProperty.SelectedItem = aComboItem;
                    break;
                }
            }
        }

        /// <summary>Raises the ValueModificationTypeChanged event.</summary>
        protected virtual void OnValueModificationTypeChanged()
        {
            // The event is raised before the layout below changes, so handlers see the new
            // modification type while the old panel visibility is still in place.
            EventHandler handler = this.ValueModificationTypeChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }

            // A null selection raises the event but skips the layout changes.
            if (cbModificationType.SelectedItem != null)
            {
                List<string> ValidPriceModProperties = new List<string>();
                // The old data source is cleared before the property list is rebuilt for the new
                // modification type.
                this.cboProperty.DataSource = null;

                bool DoPricingCheck = true;

                // Defaults are restored on every change, so switching away from the item number or
                // custom action type shows the options those cases hide.
                this.panel5.Visible = true;
                this.panel10.Visible = true;
                this.panel11.Visible = true;
                this.groupBox2.Visible = true;
                this.pnlCustomAction.Visible = false;

                switch (cbModificationType.SelectedItem.ToString())
                {
                    case "Set the item number to...":
                        {
                            // These property names are handed to CreateDataSourceFor with
                            // typeof(PriceModProperties) to build cboProperty's items for this
                            // modification type.
                            ValidPriceModProperties.Add( ((PriceModProperties)PriceModProperties.Quantity).ToString() );
                            ValidPriceModProperties.Add(((PriceModProperties)PriceModProperties.Value).ToString());

                            //can't multiple item number "packed" value so hide these options
                            this.panel10.Visible = false;
                            this.panel11.Visible = false;
                            // Unchecking raises OnRoundResultStateChanged, which disables the
                            // rounding inputs, and SaveDetailsToRule then writes
                            // RoundingDirections.None.
                            this.chkRoundResult.Checked = false;
                            this.groupBox2.Visible = false;

                            break;
                        }
                    case "Run custom action...":
                        {
                            // The custom action replaces the value section: the radio row and both
                            // value panels are hidden, and the action drop-down is shown.
                            this.pnlCustomAction.Visible = true;
                            this.panel5.Visible = false;
                            this.pnlStandardValue.Visible = false;
                            this.pnlPricingValueLookup.Visible = false;
                            this.chkRoundResult.Checked = false;
                            this.groupBox2.Visible = false;
                            // Skipping OnValueLookupTypeChanged keeps the value panels hidden;
                            // that method would show one again based on the radio buttons.
                            DoPricingCheck = false;
                            break;
                        }
                    default:
                        {
                            // Every other modification type passes ItemNumber as its only property
                            // name.
                            ValidPriceModProperties.Add( ((PriceModProperties)PriceModProperties.ItemNumber).ToString() );
                            break;
                        }
                }

                // Panel visibility is recomputed so the value panel matching the current radio
                // button reappears after a switch from custom action.
                if (DoPricingCheck == true) { this.OnValueLookupTypeChanged(); }
                // The list is rebuilt on every modification type change, so any earlier
                // cboProperty selection is lost each time.
                this.cboProperty.DataSource = CoreRoutines.EnumComboBox.CreateDataSourceFor(typeof(PriceModProperties), ValidPriceModProperties);
            }
        }

        /// <summary>Raises the ValueLookupTypeChanged event.</summary>
        protected virtual void OnValueLookupTypeChanged()
        {
            // Both panels are hidden first and then at most one is shown. Switching between the
            // two radio buttons raises CheckedChanged on each, so this runs twice per switch and
            // settles on the checked one.
            this.pnlStandardValue.Visible = false;
            this.pnlPricingValueLookup.Visible = false;
            if (this.radStandardValue.Checked == true)
            {
                this.pnlStandardValue.Visible = true;
                // Showing a panel also raises that panel's value event, so listeners hear about
                // the value now in effect.
                this.OnStandardValueChanged();
            }
            else if (this.radPricingValueLookup.Checked == true)
            {
                this.pnlPricingValueLookup.Visible = true;
                this.OnPricingValueLookupChanged();
            }


            // The lookup-type event is raised last, after the panels and value events have been
            // updated.
            EventHandler handler = this.ValueLookupTypeChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the StandardValueChanged event.</summary>
        protected virtual void OnStandardValueChanged()
        {
            // Raises StandardValueChanged with empty arguments; it is called when the standard
            // value text is validated and when standard mode is selected.
            EventHandler handler = this.StandardValueChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the PricingValueLookupChanged event.</summary>
        protected virtual void OnPricingValueLookupChanged()
        {
            // Raised whenever lookup mode is shown and after every lookup type change.
            EventHandler handler = this.PricingValueLookupChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the PricingValueTypeChanged event.</summary>
        protected virtual void OnPricingValueTypeChanged()
        {
            // All five source panels and the property label are hidden, then only the one for the
            // selected type is shown; the property label applies only to existing price mods.
            this.pnlExistingPriceMod.Visible = false;
            this.pnlPricingVariable.Visible = false;
            this.pnlCustomPricingVariable.Visible = false;
            this.pnlTableLookup.Visible = false;
            this.pnlCustomFunctions.Visible = false;
            this.lblProperty.Visible = false;

            // SelectedValue is cast directly to the lookup type enum. This handler also fires when
            // the constructor binds the types list, at which point the first entry is selected.
            switch ((PricingValueLookupTypes)this.cbxValueType.SelectedValue)
            {
                case PricingValueLookupTypes.ExistingPriceMod:
                    this.pnlExistingPriceMod.Visible = true;
                    this.lblProperty.Visible = true;
                    break;
                case PricingValueLookupTypes.PricingVariable:
                    this.pnlPricingVariable.Visible = true;
                    break;
                case PricingValueLookupTypes.CustomPricingVariable:
                    this.pnlCustomPricingVariable.Visible = true;
                    break;
                case PricingValueLookupTypes.TableLookup:
                    this.pnlTableLookup.Visible = true;
                    break;
                case PricingValueLookupTypes.CustomValueFunction:
                    this.pnlCustomFunctions.Visible = true;
                    break;
            }

            // After PricingValueTypeChanged is raised, PricingValueLookupChanged follows, because
            // changing the type also changes the value being looked up.
            EventHandler handler = this.PricingValueTypeChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }

            this.OnPricingValueLookupChanged();
        }

        /// <summary>Raises the MultiplyValueOptionChanged event.</summary>
        protected virtual void OnMultiplyValueOptionChanged()
        {
            // Disabling the box keeps its text; SaveDetailsToRule ignores that text while the
            // option is unchecked.
            if (this.chkMultiplyValue.Checked == true)
            {
                this.tbxMultiplyValue.Enabled = true;
            }
            else
            {
                this.tbxMultiplyValue.Enabled = false;
            }

            EventHandler handler = this.MultiplyValueOptionChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }
        /// <summary>Raises the IncreaseDecreaseValueOptionChanged event.</summary>
        protected virtual void OnIncreaseDecreaseValueOptionChanged()
        {
            // Same enable rule for the adder box; SaveDetailsToRule writes 0 while this option is
            // unchecked.
            if (this.chkIncreaseDecreaseValue.Checked == true)
            {
                this.tbxAdderValue.Enabled = true;
            }
            else
            {
                this.tbxAdderValue.Enabled = false;
            }

            EventHandler handler = this.IncreaseDecreaseValueOptionChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the SelectedExistingPriceModChanged event.</summary>
        protected virtual void OnSelectedExistingPriceModChanged()
        {
            // Raises SelectedExistingPriceModChanged with empty arguments whenever the price mod
            // selection changes, including changes made by the binding when the list is filled or
            // cleared.
            EventHandler handler = this.SelectedExistingPriceModChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the SelectedPricingVariableChanged event.</summary>
        protected virtual void OnSelectedPricingVariableChanged()
        {
            // Raises SelectedPricingVariableChanged with empty arguments.
            EventHandler handler = this.SelectedPricingVariableChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the SelectedCustomPricingVariableChanged event.</summary>
        protected virtual void OnSelectedCustomPricingVariableChanged()
        {
            // Raises SelectedCustomPricingVariableChanged with empty arguments.
            EventHandler handler = this.SelectedCustomPricingVariableChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the SelectedTableLookupChanged event.</summary>
        protected virtual void OnSelectedTableLookupChanged()
        {
            // Raises SelectedTableLookupChanged with empty arguments.
            EventHandler handler = this.SelectedTableLookupChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the SelectedCustomFunctionChanged event.</summary>
        protected virtual void OnSelectedCustomFunctionChanged()
        {
            // Raises SelectedCustomFunctionChanged. ReloadCustomFunctions clears and refills the
            // bound list, so this can fire several times during one reload.
            EventHandler handler = this.SelectedCustomFunctionChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the MultiplyValueChanged event.</summary>
        protected virtual void OnMultiplyValueChanged()
        {
            // Raised when the multiply text box is validated, that is, when focus leaves it; it is
            // not raised on each keystroke.
            EventHandler handler = this.MultiplyValueChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }
        /// <summary>Raises the IncreaseDecreaseValueChanged event.</summary>
        protected virtual void OnIncreaseDecreaseValueChanged()
        {
            // Raised when the adder text box is validated.
            EventHandler handler = this.IncreaseDecreaseValueChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the RoundResultStateChanged event.</summary>
        protected virtual void OnRoundResultStateChanged()
        {
            // The direction and precision inputs are enabled only while rounding is on. Their
            // contents remain when disabled, but SaveDetailsToRule then writes None and 0.
            if (this.chkRoundResult.Checked == true)
            {
                this.cbxRoundingDirection.Enabled = true;
                this.tbxRoundingPrecision.Enabled = true;
            }
            else
            {
                this.cbxRoundingDirection.Enabled = false;
                this.tbxRoundingPrecision.Enabled = false;
            }


            EventHandler handler = this.RoundResultStateChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the RoundingDirectionChanged event.</summary>
        protected virtual void OnRoundingDirectionChanged()
        {
            // Raises RoundingDirectionChanged; it also fires when the constructor binds the
            // directions list.
            EventHandler handler = this.RoundingDirectionChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>Raises the RoundingPrecisionChanged event.</summary>
        protected virtual void OnRoundingPrecisionChanged()
        {
            // Raised when the precision text box is validated.
            EventHandler handler = this.RoundingPrecisionChanged;
            if (handler != null)
            {
                handler(this, new EventArgs());
            }
        }

        /// <summary>
        /// Both radio buttons route to the same method, which reads both Checked states, so it does
        /// not matter which one raised the event.
        /// </summary>
        private void radStandardValue_CheckedChanged(object sender, EventArgs e)
        { this.OnValueLookupTypeChanged(); }
        private void radPricingValueLookup_CheckedChanged(object sender, EventArgs e)
        { this.OnValueLookupTypeChanged(); }
        /// <summary>
        /// Raises the rounding state change, which enables or disables the rounding inputs.
        /// </summary>
        private void chkRoundResult_CheckedChanged(object sender, EventArgs e)
        { this.OnRoundResultStateChanged(); }
        private void cbxRoundingDirection_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnRoundingDirectionChanged(); }



        /// <summary>
        /// Any change in the lookup type combo box swaps the visible source panel.
        /// </summary>
        private void cbxValueType_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnPricingValueTypeChanged(); }

        /// <summary>
        /// The checkbox handlers only forward to methods that enable the matching text box.
        /// </summary>
        private void chkMultiplyValue_CheckedChanged(object sender, EventArgs e)
        { this.OnMultiplyValueOptionChanged(); }
        private void chkIncreaseDecreaseValue_CheckedChanged(object sender, EventArgs e)
        { this.OnIncreaseDecreaseValueOptionChanged(); }


        /// <summary>
        /// The selection handlers below each forward to the event for their combo box without any
        /// other work.
        /// </summary>
        private void cbxExistingPriceMods_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnSelectedExistingPriceModChanged(); }

        private void cbxPricingVariable_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnSelectedPricingVariableChanged(); }

        private void cbxCustomPricingVariable_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnSelectedCustomPricingVariableChanged(); }

        private void cbxTableLookup_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnSelectedTableLookupChanged(); }

        private void cbxCustomFunction_SelectedIndexChanged(object sender, EventArgs e)
        { this.OnSelectedCustomFunctionChanged(); }

        /// <summary>
        /// Validated runs after focus leaves the box and Validating was not cancelled.
        /// </summary>
        private void tbxRoundingPrecision_Validated(object sender, EventArgs e)
        { this.OnRoundingPrecisionChanged(); }
        /// <summary>
        /// This handler leaves e.Cancel false, so focus can leave with any text; numeric checks are
        /// done in AreRuleDetailsValid.
        /// </summary>
        private void tbxRoundingPrecision_Validating(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Raises MultiplyValueChanged after the multiply box loses focus.
        /// </summary>
        private void tbxMultiplyValue_Validated(object sender, EventArgs e)
        { this.OnMultiplyValueChanged(); }
        private void tbxMultiplyValue_Validating(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Raises IncreaseDecreaseValueChanged after the adder box loses focus.
        /// </summary>
        private void tbxAdderValue_Validated(object sender, EventArgs e)
        { this.OnIncreaseDecreaseValueChanged(); }
        private void tbxAdderValue_Validating(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Raises StandardValueChanged after the standard value box loses focus.
        /// </summary>
        private void tbxStandardValue_Validated(object sender, EventArgs e)
        { this.OnStandardValueChanged(); }
        private void tbxStandardValue_Validating(object sender, CancelEventArgs e)
        {
        }

        /// <summary>
        /// Fires for user choices and for the SelectedItem assignments in LoadRuleDetails, so panel
        /// visibility and the cboProperty items stay in line with the modification type.
        /// </summary>
        private void cbModificationType_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnValueModificationTypeChanged();
        }
    }
}
