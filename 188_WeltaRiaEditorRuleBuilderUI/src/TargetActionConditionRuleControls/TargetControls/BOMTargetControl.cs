/*
 * Presents a BOM rule's target as labelled combo boxes for assembly, part, assembly instruction,
 * part instruction, routing code and base unit, each bound to a display copy of a caller-filled
 * list of name/ID string pairs. Callers fill the public Available lists. Every change to one of
 * them rebuilds its filtered copy, with a leading "-Any-" pair valued "-1" when allowed, and is
 * re-raised as a public event. LoadRuleDetails uses the rule type to pick the visible panels and
 * the lists that get the "-Any-" row, rebuilds the lists, then selects the stored IDs.
 * AreRuleDetailsValid reports missing selections, and SaveDetailsToRule writes the chosen ID and
 * name back into the BOMRule.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using System.ComponentModel;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    public partial class BOMTargetControl : BaseControl
    {
        #region Events
        /// <summary>
        /// Each of these six events is raised after its Available list changes and its filtered
        /// copy has been rebuilt. It passes on the original ListChangedEventArgs unchanged.
        /// </summary>
        public event EventHandler<ListChangedEventArgs> AvailableAssembliesModified;
        public event EventHandler<ListChangedEventArgs> AvailablePartsModified;
        public event EventHandler<ListChangedEventArgs> AvailableAssemblyInstructionsModified;
        public event EventHandler<ListChangedEventArgs> AvailablePartInstructionsModified;
        public event EventHandler<ListChangedEventArgs> AvailableRoutingCodesModified;
        public event EventHandler<ListChangedEventArgs> AvailableBaseUnitsModified;
        /// <summary>
        /// Each of these is raised from its combo's SelectedIndexChanged. That includes changes
        /// made in code, such as LoadRuleDetails setting SelectedValue or SelectedIndex.
        /// </summary>
        public event EventHandler SelectedAssemblyChanged;
        public event EventHandler SelectedPartChanged;
        public event EventHandler SelectedAssemblyInstructionChanged;
        public event EventHandler SelectedPartInstructionChanged;
        public event EventHandler SelectedRoutingCodeChanged;
        #endregion

        #region Members
        /// <summary>
        /// Source lists filled by callers. Each pair's Key is the text shown in the combo, and its
        /// Value is the ID as a string, which SaveDetailsToRule later parses with Int32.Parse.
        /// These instances are created once and never replaced, so the ListChanged handlers
        /// attached in the constructor stay attached.
        /// </summary>
        private BindingList<KeyValuePair<String, String>> oAvailableAssemblies = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oAvailableParts = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oAvailableAssemblyInstructions = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oAvailablePartInstructions = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oAvailableRoutingCodes = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oAvailableBaseUnits = new BindingList<KeyValuePair<String, String>>();
        /// <summary>
        /// Display copies bound to the combo boxes. Each holds its Available list's pairs in the
        /// same order, plus "-Any-" at index 0 when the matching AllowBlank flag is set. They are
        /// only ever rebuilt wholesale by the RefreshFiltered methods.
        /// </summary>
        private BindingList<KeyValuePair<String, String>> oFilteredAvailableAssemblies = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oFilteredAvailableParts = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oFilteredAvailableAssemblyInstructions = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oFilteredAvailablePartInstructions = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oFilteredAvailableRoutingCodes = new BindingList<KeyValuePair<String, String>>();
        private BindingList<KeyValuePair<String, String>> oFilteredAvailableBaseUnits = new BindingList<KeyValuePair<String, String>>();
        /// <summary>
        /// Decide whether each filtered list gets the "-Any-" row. LoadRuleDetails resets and sets
        /// them from the rule type, and it does so before it rebuilds the lists that read them.
        /// </summary>
        private bool bAllowBlankAssembly = false;
        private bool bAllowBlankPart = false;
        private bool bAllowBlankAssemblyInstruction = false;
        private bool bAllowBlankPartInstruction = false;
        private bool bAllowBlankRoutingCodes = false;
        private bool bAllowBlankBaseUnit = false;
        #endregion

        #region Constructors
        public BOMTargetControl()
        {
            // Must come first, because the combo boxes bound below are created inside
            // InitializeComponent.
            this.InitializeComponent();

            //Wire up the events
            this.AvailableAssemblies.ListChanged += new System.ComponentModel.ListChangedEventHandler(this.AvailableAssemblies_ListChanged);
            // The handlers go on before the bindings are made, so every later change to a source
            // list flows into the bound copy.
            this.AvailableParts.ListChanged += new System.ComponentModel.ListChangedEventHandler(this.AvailableParts_ListChanged);
            this.AvailableAssemblyInstructions.ListChanged += new System.ComponentModel.ListChangedEventHandler(this.AvailableAssemblyInstructions_ListChanged);
            this.AvailablePartInstructions.ListChanged += new System.ComponentModel.ListChangedEventHandler(this.AvailablePartInstructions_ListChanged);
            this.AvailableRoutingCodes.ListChanged += new System.ComponentModel.ListChangedEventHandler(this.AvailableRoutingCodes_ListChanged);
            this.AvailableBaseUnits.ListChanged += new System.ComponentModel.ListChangedEventHandler(this.AvailableBaseUnits_ListChanged);
            
            //Wire the filtered lists to their comboboxes
            this.cbxAssembly.DisplayMember = "Key";
            // The combo shows each pair's Key and returns its Value as SelectedValue. For example,
            // a pair ("Frame A", "42") is displayed as "Frame A" and yields SelectedValue "42".
            this.cbxAssembly.ValueMember = "Value";
            this.cbxAssembly.DataSource = this.FilteredAvailableAssemblies;

            this.cbxPart.DisplayMember = "Key";
            this.cbxPart.ValueMember = "Value";
            this.cbxPart.DataSource = this.FilteredAvailableParts;

            this.cbxAssemblyInstruction.DisplayMember = "Key";
            this.cbxAssemblyInstruction.ValueMember = "Value";
            this.cbxAssemblyInstruction.DataSource = this.FilteredAvailableAssemblyInstructions;

            this.cbxPartInstruction.DisplayMember = "Key";
            this.cbxPartInstruction.ValueMember = "Value";
            this.cbxPartInstruction.DataSource = this.FilteredAvailablePartInstructions;

            this.cbxRoutingCodes.DisplayMember = "Key";
            this.cbxRoutingCodes.ValueMember = "Value";
            this.cbxRoutingCodes.DataSource = this.FilteredAvailableRoutingCodes;

            this.cbxBaseUnits.DisplayMember = "Key";
            this.cbxBaseUnits.ValueMember = "Value";
            this.cbxBaseUnits.DataSource = this.FilteredAvailableBaseUnits;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Returns the live list rather than a copy. A caller's Add or Remove here immediately
        /// rebuilds the filtered copy bound to cbxAssembly. The next five properties follow the
        /// same pattern for their own lookups.
        /// </summary>
        public BindingList<KeyValuePair<String, String>> AvailableAssemblies
        {
            get { return this.oAvailableAssemblies; }
        }

        public BindingList<KeyValuePair<String, String>> AvailableParts
        {
            get { return this.oAvailableParts; }
        }

        public BindingList<KeyValuePair<String, String>> AvailableAssemblyInstructions
        {
            get { return this.oAvailableAssemblyInstructions; }
        }

        public BindingList<KeyValuePair<String, String>> AvailablePartInstructions
        {
            get { return this.oAvailablePartInstructions; }
        }

        public BindingList<KeyValuePair<String, String>> AvailableRoutingCodes
        {
            get { return this.oAvailableRoutingCodes; }
        }

        public BindingList<KeyValuePair<String, String>> AvailableBaseUnits
        {
            get { return this.oAvailableBaseUnits; }
        }

        /// <summary>
        /// Read-only view of the flag. Only LoadRuleDetails changes it, so it reflects the last
        /// loaded rule type and stays false before any load.
        /// </summary>
        public Boolean AllowBlankAssembly
        {
            get { return this.bAllowBlankAssembly; }
        }

        public Boolean AllowBlankPart
        {
            get { return this.bAllowBlankPart; }
        }

        public Boolean AllowBlankAssemblyInstruction
        {
            get { return this.bAllowBlankAssemblyInstruction; }
        }

        public Boolean AllowBlankPartInstruction
        {
            get { return this.bAllowBlankPartInstruction; }
        }

        public Boolean AllowBlankRoutingCodes
        {
            get { return this.bAllowBlankRoutingCodes; }
        }

        public Boolean AllowBlankBaseUnit
        {
            get { return this.bAllowBlankBaseUnit; }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Bound to cbxAssembly in the constructor. It is protected so derived controls can read
        /// exactly the rows the combo shows, including any "-Any-" row.
        /// </summary>
        protected BindingList<KeyValuePair<String, String>> FilteredAvailableAssemblies
        {
            get { return this.oFilteredAvailableAssemblies; }
        }

        protected BindingList<KeyValuePair<String, String>> FilteredAvailableParts
        {
            get { return this.oFilteredAvailableParts; }
        }

        protected BindingList<KeyValuePair<String, String>> FilteredAvailableAssemblyInstructions
        {
            get { return this.oFilteredAvailableAssemblyInstructions; }
        }

        protected BindingList<KeyValuePair<String, String>> FilteredAvailablePartInstructions
        {
            get { return this.oFilteredAvailablePartInstructions; }
        }

        protected BindingList<KeyValuePair<String, String>> FilteredAvailableRoutingCodes
        {
            get { return this.oFilteredAvailableRoutingCodes; }
        }

        protected BindingList<KeyValuePair<String, String>> FilteredAvailableBaseUnits
        {
            get { return this.oFilteredAvailableBaseUnits; }
        }

        public KeyValuePair<String, String> GetNotSpecifiedPairValue()
        {
            // "-1" is the value LoadRuleDetails assigns to SelectedValue to pick this row. It
            // falls outside the "> 0" test used for real IDs. If it is saved, Int32.Parse turns it
            // into -1.
            return new KeyValuePair<String, String>("-Any-", "-1");
        }

        /// <summary>
        /// Rebuilds from scratch: clear, copy every Available pair in order, then add "-Any-" at
        /// the front if allowed. With three assemblies and the flag set, the combo ends up with
        /// four rows, "-Any-" first. Because the combo is bound to this list, clearing it drops the
        /// current selection, so callers must reselect afterwards, as LoadRuleDetails does.
        /// </summary>
        private void RefreshFilteredAssemblies()
        {
            this.FilteredAvailableAssemblies.Clear();

            foreach (KeyValuePair<String, String> oPair in this.AvailableAssemblies)
            {
                this.FilteredAvailableAssemblies.Add(oPair);
            }

            if (this.AllowBlankAssembly)
            {
                // Inserting at index 0 keeps "-Any-" first however many pairs were copied. If the
                // Available list is empty, it becomes the only row.
                this.FilteredAvailableAssemblies.Insert(0, GetNotSpecifiedPairValue());
            }
        }

        /// <summary>
        /// Same steps as RefreshFilteredAssemblies, for parts and AllowBlankPart.
        /// </summary>
        private void RefreshFilteredParts()
        {
            this.FilteredAvailableParts.Clear();

            foreach (KeyValuePair<String, String> oPair in this.AvailableParts)
            {
                this.FilteredAvailableParts.Add(oPair);
            }

            if (this.AllowBlankPart)
            {
                this.FilteredAvailableParts.Insert(0, GetNotSpecifiedPairValue());
            }
        }

        private void RefreshFilteredAssemblyInstructions()
        {
            this.FilteredAvailableAssemblyInstructions.Clear();

            foreach (KeyValuePair<String, String> oPair in this.AvailableAssemblyInstructions)
            {
                this.FilteredAvailableAssemblyInstructions.Add(oPair);
            }

            if (this.AllowBlankAssemblyInstruction)
            {
                this.FilteredAvailableAssemblyInstructions.Insert(0, GetNotSpecifiedPairValue());
            }
        }

        private void RefreshFilteredPartInstructions()
        {
            this.FilteredAvailablePartInstructions.Clear();

            foreach (KeyValuePair<String, String> oPair in this.AvailablePartInstructions)
            {
                this.FilteredAvailablePartInstructions.Add(oPair);
            }

            if (this.AllowBlankPartInstruction)
            {
                this.FilteredAvailablePartInstructions.Insert(0, GetNotSpecifiedPairValue());
            }
        }

        /// <summary>
        /// LoadRuleDetails resets AllowBlankRoutingCodes to false and never sets it true, so a
        /// rebuild after a load adds no "-Any-" row here.
        /// </summary>
        private void RefreshFilteredRoutingCodes()
        {
            this.FilteredAvailableRoutingCodes.Clear();

            foreach (KeyValuePair<String, String> oPair in this.AvailableRoutingCodes)
            {
                this.FilteredAvailableRoutingCodes.Add(oPair);
            }

            if (this.AllowBlankRoutingCodes)
            {
                this.FilteredAvailableRoutingCodes.Insert(0, GetNotSpecifiedPairValue());
            }
        }

        /// <summary>
        /// LoadRuleDetails sets AllowBlankBaseUnit true on every load. From the first load onward
        /// this list starts with "-Any-"; before any load the flag is false.
        /// </summary>
        private void RefreshFilteredBaseUnits()
        {
            this.FilteredAvailableBaseUnits.Clear();

            foreach (KeyValuePair<String, String> oPair in this.AvailableBaseUnits)
            {
                this.FilteredAvailableBaseUnits.Add(oPair);
            }

            if (this.AllowBlankBaseUnit)
            {
                this.FilteredAvailableBaseUnits.Insert(0, GetNotSpecifiedPairValue());
            }
        }

        #endregion

        #region Overrides
        /// <summary>
        /// Marks this control as the target editor among the rule detail controls.
        /// </summary>
        public override RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.Target; }
        }

        /// <summary>
        /// Runs every check instead of stopping at the first gap, so all missing selections are
        /// reported together. SelectedValue is null only when no row is selected; a selected
        /// "-Any-" row yields "-1" and passes. Example: a BOMPartInstructionAdd rule with nothing
        /// selected gets four messages (base unit, assembly, part, part instruction), and the
        /// method returns false.
        /// </summary>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            Boolean Return = true;

            // Base unit and assembly are checked for every rule type, whichever panels
            // LoadRuleDetails made visible.
            if (this.cbxBaseUnits.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a base unit as a target.");
                Return = false;
            }

            if (this.cbxAssembly.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select an assembly as a target.");
                Return = false;
            }

            // Assembly-instruction rule types must also have an assembly instruction.
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMAssemblyInstructionProductCodes:
                case SimpleRuleTypes.BOMAssemblyInstructionSerialNumbers:
                case SimpleRuleTypes.BOMAssemblyInstructionAdd:
                case SimpleRuleTypes.BOMAssemblyInstructionRemove:
                    {
                        if (this.cbxAssemblyInstruction.SelectedValue == null)
                        {
                            ValidationErrors.AddMessage("Need to select an assembly instruction as a target.");
                            Return = false;
                        }
                        break;
                    }
            }

            // The two routing-code rule types must also have a routing code.
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMRoutingCodesAddAssembly:
                case SimpleRuleTypes.BOMRoutingCodesAddPart:
                    {
                        if (this.cbxRoutingCodes.SelectedValue == null)
                        {
                            ValidationErrors.AddMessage("Need to select a routing code as a target.");
                            Return = false;
                        }
                        break;
                    }
            };
            // Part rule types need a part, and so do the part-instruction rule types, which get a
            // second check for the part instruction below.
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartAdd:
                case SimpleRuleTypes.BOMPartRemove:
                case SimpleRuleTypes.BOMPartReplace:
                case SimpleRuleTypes.BOMProductCodePartAdd:
                case SimpleRuleTypes.BOMProductCodePartRemove:
                case SimpleRuleTypes.BOMProductCodePartReplace:
                case SimpleRuleTypes.BOMPartInstructionProductCodes:
                case SimpleRuleTypes.BOMPartInstructionSerialNumbers:
                case SimpleRuleTypes.BOMPartInstructionAdd:
                case SimpleRuleTypes.BOMPartInstructionRemove:
                    {
                        if (this.cbxPart.SelectedValue == null)
                        {
                            ValidationErrors.AddMessage("Need to select a part as a target.");
                            Return = false;
                        }

                        break;
                    }
            }


            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartInstructionProductCodes:
                case SimpleRuleTypes.BOMPartInstructionSerialNumbers:
                case SimpleRuleTypes.BOMPartInstructionAdd:
                case SimpleRuleTypes.BOMPartInstructionRemove:
                    {
                        if (this.cbxPartInstruction.SelectedValue == null)
                        {
                            ValidationErrors.AddMessage("Need to select a part instruction as a target.");
                            Return = false;
                        }

                        break;
                    }
            }
            return Return;
        }

        /// <summary>
        /// The steps must run in this order: reset, derive panel visibility and AllowBlank flags
        /// from the rule type, rebuild the filtered lists (which read those flags), then select the
        /// stored IDs (which need the rebuilt rows). Rebuilding after selecting would clear the
        /// selections. LoadErrors is never written, and the result is always true.
        /// </summary>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            Boolean Return = true;

            // Hides every panel and clears the flags so nothing carries over from a previous rule;
            // the switches below only turn things on. bAllowBlankBaseUnit is not reset because it
            // is set true unconditionally further down.
            this.pnlAssembly.Visible = false;
            this.pnlPart.Visible = false;
            this.pnlAssemblyInstruction.Visible = false;
            this.pnlPartInstruction.Visible = false;
            this.pnlRoutingCodes.Visible = false;
            this.pnlBaseUnit.Visible = false;
            this.bAllowBlankAssembly = false;
            this.bAllowBlankPart = false;
            this.bAllowBlankAssemblyInstruction = false;
            this.bAllowBlankPartInstruction = false;
            this.bAllowBlankRoutingCodes = false;

            // The rule-type groups in these five switches do not overlap. Each listed type shows
            // exactly one panel, and any other type shows none; the base-unit panel is left
            // hidden.
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartAdd:
                case SimpleRuleTypes.BOMPartRemove:
                case SimpleRuleTypes.BOMPartReplace:
                case SimpleRuleTypes.BOMProductCodePartAdd:
                case SimpleRuleTypes.BOMProductCodePartRemove:
                case SimpleRuleTypes.BOMProductCodePartReplace:
                    {
                        this.pnlPart.Visible = true;
                        break;
                    }
            }

            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMAssemblyInstructionProductCodes:
                case SimpleRuleTypes.BOMAssemblyInstructionSerialNumbers:
                case SimpleRuleTypes.BOMAssemblyInstructionAdd:
                case SimpleRuleTypes.BOMAssemblyInstructionRemove:
                    {
                        this.pnlAssemblyInstruction.Visible = true;
                        break;
                    }
            }

            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartInstructionProductCodes:
                case SimpleRuleTypes.BOMPartInstructionSerialNumbers:
                case SimpleRuleTypes.BOMPartInstructionAdd:
                case SimpleRuleTypes.BOMPartInstructionRemove:
                    {
                        this.pnlPartInstruction.Visible = true;
                        break;
                    }
            }

            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMRoutingCodesAddAssembly:
                case SimpleRuleTypes.BOMRoutingCodesAddPart:
                    {
                        this.pnlRoutingCodes.Visible = true;
                        break;
                    }
            }

            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartAssemblyAdd:
                case SimpleRuleTypes.BOMPartAssemblyRemove:
                    {
                        this.pnlAssembly.Visible = true;
                        break;
                    }
            }

            #region Allow Blank Lookups
            // Assembly
            switch (SourceRule.RuleType)
            {
                // Each flag is the inverse of panel visibility. The lookup that is this rule's own
                // target must be chosen, and every other lookup allows "-Any-". For BOMPartAdd,
                // bAllowBlankPart stays false while assembly, assembly instruction and part
                // instruction allow blank.
                case SimpleRuleTypes.BOMPartAssemblyAdd:
                case SimpleRuleTypes.BOMPartAssemblyRemove:
                    break;
                default:
                    this.bAllowBlankAssembly = true;
                    break;
            }

            // Part
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartAdd:
                case SimpleRuleTypes.BOMPartRemove:
                case SimpleRuleTypes.BOMPartReplace:
                case SimpleRuleTypes.BOMProductCodePartAdd:
                case SimpleRuleTypes.BOMProductCodePartRemove:
                case SimpleRuleTypes.BOMProductCodePartReplace:
                    break;
                default:
                    this.bAllowBlankPart = true;
                    break;
            }

            // Assembly Instruction
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMAssemblyInstructionProductCodes:
                case SimpleRuleTypes.BOMAssemblyInstructionSerialNumbers:
                case SimpleRuleTypes.BOMAssemblyInstructionAdd:
                case SimpleRuleTypes.BOMAssemblyInstructionRemove:
                    break;
                default:
                    this.bAllowBlankAssemblyInstruction = true;
                    break;
            }

            // Part Instrucction
            switch (SourceRule.RuleType)
            {
                case SimpleRuleTypes.BOMPartInstructionProductCodes:
                case SimpleRuleTypes.BOMPartInstructionSerialNumbers:
                case SimpleRuleTypes.BOMPartInstructionAdd:
                case SimpleRuleTypes.BOMPartInstructionRemove:
                    break;
                default:
                    this.bAllowBlankPartInstruction = true;
                    break;
            }
            #endregion
            // Every rule allows a blank base unit
            this.bAllowBlankBaseUnit = true;

            // Refresh the data binding for the comboboxes
            this.RefreshFilteredAssemblies();
            // These calls must follow the flag switches, since each refresh reads its AllowBlank
            // flag. They must also precede the selections below, because each rebuild clears its
            // combo's selection.
            this.RefreshFilteredParts();
            this.RefreshFilteredAssemblyInstructions();
            this.RefreshFilteredPartInstructions();
            this.RefreshFilteredRoutingCodes();
            this.RefreshFilteredBaseUnits();

            // Populate the values in the comboboxes
            switch (SourceRule.RuleType)
            {
                // The assembly selection is only set for the two part-assembly types; for other
                // types the combo keeps whatever row the rebuild left. AllowBlankAssembly is false
                // for these two types, so a TargetAssemblyID of 0 or less clears the selection
                // instead of choosing "-Any-". The casts assume the rule is a BOMRule; any other
                // SimpleRule throws InvalidCastException.
                case SimpleRuleTypes.BOMPartAssemblyAdd:
                case SimpleRuleTypes.BOMPartAssemblyRemove:
                    {
                        if (((BOMRule)SourceRule).TargetAssemblyID > 0)
                        {
                            // Stored IDs are matched as strings against each pair's Value. For
                            // example, TargetAssemblyID 42 selects the pair whose Value is "42".
                            cbxAssembly.SelectedValue = ((BOMRule)SourceRule).TargetAssemblyID.ToString();
                        }
                        else if (AllowBlankAssembly)
                        {
                            cbxAssembly.SelectedValue = "-1";
                        }
                        else
                        {
                            // SelectedIndex -1 leaves the combo with no row, so SelectedValue
                            // becomes null and AreRuleDetailsValid reports it.
                            cbxAssembly.SelectedIndex = -1;
                        }
                        break;
                    }
            }

            switch (SourceRule.RuleType)
            {
                // Same pattern for parts. AllowBlankPart is false for these types, so a
                // TargetPartID of 0 or less leaves no part selected.
                case SimpleRuleTypes.BOMPartAdd:
                case SimpleRuleTypes.BOMPartRemove:
                case SimpleRuleTypes.BOMPartReplace:
                case SimpleRuleTypes.BOMProductCodePartAdd:
                case SimpleRuleTypes.BOMProductCodePartRemove:
                case SimpleRuleTypes.BOMProductCodePartReplace:
                    {
                        if ((((BOMRule)SourceRule).TargetPartID > 0) )
                        {
                            cbxPart.SelectedValue = ((BOMRule)SourceRule).TargetPartID.ToString();
                        }
                        else if(AllowBlankPart)
                        {
                            cbxPart.SelectedValue = "-1";
                        }
                        else
                        {
                            cbxPart.SelectedIndex = -1;
                        }
                        break;
                    }
            }

            // Unlike assembly and part, the instruction and routing-code selections are set for
            // every rule type, so this BOMRule cast runs for all rules. For a rule that is not an
            // assembly-instruction type and has TargetAssmInstrID 0, the flag is true and "-Any-"
            // is selected.
            if (((BOMRule)SourceRule).TargetAssmInstrID > 0)
            {
                cbxAssemblyInstruction.SelectedValue = ((BOMRule)SourceRule).TargetAssmInstrID.ToString();
            }
            else if(AllowBlankAssemblyInstruction)
            {
                cbxAssemblyInstruction.SelectedValue = "-1";
            }
            else
            {
                cbxAssemblyInstruction.SelectedIndex = -1;
            }

            // For part-instruction rule types this flag is false, so a stored ID of 0 or less
            // clears the selection and validation then asks for a part instruction.
            if (((BOMRule)SourceRule).TargetPartInstrID > 0)
            {
                cbxPartInstruction.SelectedValue = ((BOMRule)SourceRule).TargetPartInstrID.ToString();
            }
            else if(AllowBlankPartInstruction)
            {
                cbxPartInstruction.SelectedValue = "-1";
            }
            else
            {
                cbxPartInstruction.SelectedIndex = -1;
            }

            // AllowBlankRoutingCodes is still false after the reset above, so a routing code ID of
            // 0 or less always ends in the else branch, leaving no selection.
            if (((BOMRule)SourceRule).TargetRoutingCodeID > 0)
            {
                cbxRoutingCodes.SelectedValue = ((BOMRule)SourceRule).TargetRoutingCodeID.ToString();
            }
            else if (AllowBlankRoutingCodes)
            {
                cbxRoutingCodes.SelectedValue = "-1";
            }
            else
            {
                cbxRoutingCodes.SelectedIndex = -1;
            }


            // A static flag used once: it is cleared as soon as it is read, so only this load
            // locks a combo. Only the combo for the rule type's own target is disabled, and the
            // other lookups stay editable. This method only ever sets Enabled to false.
            if (PKRuleViewUtility.LockPrimaryBomTarget)
            {
                PKRuleViewUtility.LockPrimaryBomTarget = false;
                switch (SourceRule.RuleType)
                {
                    case SimpleRuleTypes.BOMPartAssemblyAdd:
                    case SimpleRuleTypes.BOMPartAssemblyRemove:
                        {
                            cbxAssembly.Enabled = false;
                            break;
                        }
                    case SimpleRuleTypes.BOMAssemblyInstructionProductCodes:
                    case SimpleRuleTypes.BOMAssemblyInstructionSerialNumbers:
                    case SimpleRuleTypes.BOMAssemblyInstructionAdd:
                    case SimpleRuleTypes.BOMAssemblyInstructionRemove:
                        {
                            cbxAssemblyInstruction.Enabled = false;
                            break;
                        }
                    case SimpleRuleTypes.BOMPartAdd:
                    case SimpleRuleTypes.BOMPartRemove:
                    case SimpleRuleTypes.BOMPartReplace:
                    case SimpleRuleTypes.BOMProductCodePartAdd:
                    case SimpleRuleTypes.BOMProductCodePartRemove:
                    case SimpleRuleTypes.BOMProductCodePartReplace:
                        {
                            cbxPart.Enabled = false;
                            break;
                        }
                    case SimpleRuleTypes.BOMPartInstructionProductCodes:
                    case SimpleRuleTypes.BOMPartInstructionSerialNumbers:
                    case SimpleRuleTypes.BOMPartInstructionAdd:
                    case SimpleRuleTypes.BOMPartInstructionRemove:
                        {
                            cbxPartInstruction.Enabled = false;
                            break;
                        }
                    case SimpleRuleTypes.BOMRoutingCodesAddAssembly:
                    case SimpleRuleTypes.BOMRoutingCodesAddPart:
                        {
                            cbxRoutingCodes.Enabled = false;
                            break;
                        }
                }
            }


            return Return;
        }


        /// <summary>
        /// Writes back only the lookup that is the rule type's own target; the base unit and other
        /// fields keep their loaded values. Each ID comes from Int32.Parse of the selected Value,
        /// so every Value in the Available lists must be an integer string, or a FormatException is
        /// thrown. A null selection leaves the rule untouched, and the result is always true.
        /// </summary>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
             Boolean Return = true;

             switch (SourceRule.RuleType)
             {
                 case SimpleRuleTypes.BOMPartAssemblyAdd:
                 case SimpleRuleTypes.BOMPartAssemblyRemove:
                     {
                         // Example: selecting ("Frame A", "42") sets TargetAssemblyID to 42 and
                         // TargetAssembly to a BOMAssembly built from 42 and "Frame A". Casting
                         // SelectedItem works because every bound row is a KeyValuePair<String,
                         // String>.
                         if (this.cbxAssembly.SelectedValue != null)
                         {
                             ((BOMRule)SourceRule).TargetAssemblyID = Int32.Parse(this.cbxAssembly.SelectedValue.ToString());
                             ((BOMRule)SourceRule).TargetAssembly = new BOMAssembly(((BOMRule)SourceRule).TargetAssemblyID,
                                ((KeyValuePair<String, String>)this.cbxAssembly.SelectedItem).Key);
                         }
                         break;
                     }
             }
             switch (SourceRule.RuleType)
             {
                case SimpleRuleTypes.BOMAssemblyInstructionProductCodes:
                case SimpleRuleTypes.BOMAssemblyInstructionSerialNumbers:
                case SimpleRuleTypes.BOMAssemblyInstructionAdd:
                case SimpleRuleTypes.BOMAssemblyInstructionRemove:

                    // The instruction object gets the parsed ID plus the row's Key as its name,
                    // the same way as the assembly above.
                    if (this.cbxAssemblyInstruction.SelectedValue != null)
                    {
                        ((BOMRule)SourceRule).TargetAssmInstrID = Int32.Parse(this.cbxAssemblyInstruction.SelectedValue.ToString());
                        ((BOMRule)SourceRule).TargetAssmInstr = new BOMInstruction( ((BOMRule)SourceRule).TargetAssmInstrID,
                            ((KeyValuePair<String, String>)this.cbxAssemblyInstruction.SelectedItem).Key);
                    }
                    break;
             }

             switch (SourceRule.RuleType)
             {
                 case SimpleRuleTypes.BOMPartAdd:
                 case SimpleRuleTypes.BOMPartRemove:
                 case SimpleRuleTypes.BOMPartReplace:
                 case SimpleRuleTypes.BOMProductCodePartAdd:
                 case SimpleRuleTypes.BOMProductCodePartRemove:
                 case SimpleRuleTypes.BOMProductCodePartReplace:
                     // If "-Any-" were selected here, the part ID would be saved as -1. For these
                     // types, though, LoadRuleDetails leaves AllowBlankPart false, so that row is
                     // absent after a load.
                     if (this.cbxPart.SelectedValue != null)
                     {
                         ((BOMRule)SourceRule).TargetPartID = Int32.Parse(this.cbxPart.SelectedValue.ToString());
                         ((BOMRule)SourceRule).TargetPart = new BOMPart(((BOMRule)SourceRule).TargetPartID,
                            ((KeyValuePair<String, String>)this.cbxPart.SelectedItem).Key);
                    }
                     break;
             }

             switch (SourceRule.RuleType)
             {
                 case SimpleRuleTypes.BOMPartInstructionProductCodes:
                 case SimpleRuleTypes.BOMPartInstructionSerialNumbers:
                 case SimpleRuleTypes.BOMPartInstructionAdd:
                 case SimpleRuleTypes.BOMPartInstructionRemove:
                     if (this.cbxPartInstruction.SelectedValue != null)
                     {
                         ((BOMRule)SourceRule).TargetPartInstrID = Int32.Parse(this.cbxPartInstruction.SelectedValue.ToString());
                         ((BOMRule)SourceRule).TargetPartInstr = new BOMInstruction( ((BOMRule)SourceRule).TargetPartInstrID,
                            ((KeyValuePair<String, String>)this.cbxPartInstruction.SelectedItem).Key);
                    }
                     break;
             }

             switch (SourceRule.RuleType)
             {
                 case SimpleRuleTypes.BOMRoutingCodesAddAssembly:
                 case SimpleRuleTypes.BOMRoutingCodesAddPart:
                     // The routing code object is built from the parsed ID and the displayed Key,
                     // the same way as the other lookups.
                     if (this.cbxRoutingCodes.SelectedValue != null)
                     {
                         ((BOMRule)SourceRule).TargetRoutingCodeID = Int32.Parse(this.cbxRoutingCodes.SelectedValue.ToString());
                         ((BOMRule)SourceRule).TargetRoutingCode = new BOMRoutingCode(((BOMRule)SourceRule).TargetRoutingCodeID,
                            ((KeyValuePair<String, String>)this.cbxRoutingCodes.SelectedItem).Key);
                    }
                     break;
             }

            return Return;
        }
        #endregion

        #region Protected Event Overrides

        /// <summary>
        /// Rebuilds the filtered copy before notifying subscribers, so handlers of
        /// AvailableAssembliesModified already see the updated combo rows. BindingList raises
        /// ListChanged for each single Add or Remove, so filling n items rebuilds the copy n times.
        /// </summary>
        protected virtual void OnAvailableAssembliesModified(ListChangedEventArgs SourceArgs)
        {
            this.RefreshFilteredAssemblies();

            // The null test skips raising when nothing has subscribed.
            if (this.AvailableAssembliesModified != null)
            {
                this.AvailableAssembliesModified(this, SourceArgs);
            }
        }

        protected virtual void OnAvailablePartsModified(ListChangedEventArgs SourceArgs)
        {
            this.RefreshFilteredParts();

            if (this.AvailablePartsModified != null)
            {
                this.AvailablePartsModified(this, SourceArgs);
            }
        }

        protected virtual void OnAvailableAssemblyInstructionsModified(ListChangedEventArgs SourceArgs)
        {
            this.RefreshFilteredAssemblyInstructions();

            if (this.AvailableAssemblyInstructionsModified != null)
            {
                this.AvailableAssemblyInstructionsModified(this, SourceArgs);
            }
        }

        protected virtual void OnAvailablePartInstructionsModified(ListChangedEventArgs SourceArgs)
        {
            this.RefreshFilteredPartInstructions();

            if (this.AvailablePartInstructionsModified != null)
            {
                this.AvailablePartInstructionsModified(this, SourceArgs);
            }
        }

        protected virtual void OnAvailableRoutingCodesModified(ListChangedEventArgs SourceArgs)
        {
            this.RefreshFilteredRoutingCodes();

            if (this.AvailableRoutingCodesModified != null)
            {
                this.AvailableRoutingCodesModified(this, SourceArgs);
            }
        }

        protected virtual void OnAvailableBaseUnitsModified(ListChangedEventArgs SourceArgs)
        {
            // The base-unit rebuild uses the AllowBlankBaseUnit value from the last load, so
            // "-Any-" appears only after a load has set the flag.
            this.RefreshFilteredBaseUnits();

            if (this.AvailableBaseUnitsModified != null)
            {
                this.AvailableBaseUnitsModified(this, SourceArgs);
            }
        }

        /// <summary>
        /// Forwards combo selection changes with empty EventArgs; subscribers read the new
        /// selection from the control itself.
        /// </summary>
        protected virtual void OnSelectedAssemblyChanged()
        {
            if (this.SelectedAssemblyChanged != null)
            {
                this.SelectedAssemblyChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSelectedPartChanged()
        {
            if (this.SelectedPartChanged != null)
            {
                this.SelectedPartChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSelectedAssemblyInstructionChanged()
        {
            if (this.SelectedAssemblyInstructionChanged != null)
            {
                this.SelectedAssemblyInstructionChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSelectedPartInstructionChanged()
        {
            if (this.SelectedPartInstructionChanged != null)
            {
                this.SelectedPartInstructionChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSelectedRoutingCodeChanged()
        {
            if (this.SelectedRoutingCodeChanged != null)
            {
                this.SelectedRoutingCodeChanged(this, new EventArgs());
            }
        }

        protected virtual void OnSelectedBaseUnitChanged()
        {
            if (this.SelectedPartInstructionChanged != null)
            {
                this.SelectedPartInstructionChanged(this, new EventArgs());
            }
        }

        #endregion

        #region Private Event Handlers  

        /// <summary>
        /// Attached to the Available lists in the constructor. They only route each change through
        /// the virtual On...Modified methods, so a derived control can override what happens.
        /// </summary>
        private void AvailableAssemblies_ListChanged(object sender, ListChangedEventArgs e)
        {
            this.OnAvailableAssembliesModified(e);
        }

        private void AvailableParts_ListChanged(object sender, ListChangedEventArgs e)
        {
            this.OnAvailablePartsModified(e);
        }

        private void AvailableAssemblyInstructions_ListChanged(object sender, ListChangedEventArgs e)
        {
            this.OnAvailableAssemblyInstructionsModified(e);
        }

        private void AvailablePartInstructions_ListChanged(object sender, ListChangedEventArgs e)
        {
            this.OnAvailablePartInstructionsModified(e);
        }

        private void AvailableRoutingCodes_ListChanged(object sender, ListChangedEventArgs e)
        {
            this.OnAvailableRoutingCodesModified(e);
        }

        private void AvailableBaseUnits_ListChanged(object sender, ListChangedEventArgs e)
        {
            this.OnAvailableBaseUnitsModified(e);
        }

        #endregion

        /// <summary>
        /// Attached to SelectedIndexChanged by InitializeComponent. Each of these handlers forwards
        /// to its matching On...Changed method.
        /// </summary>
        private void cbxAssembly_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedAssemblyChanged();
        }

        private void cbxPart_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedPartChanged();
        }

        private void cbxAssemblyInstruction_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedAssemblyInstructionChanged();
        }

        private void cbxPartInstruction_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedPartInstructionChanged();
        }

        private void cbxRoutingCodes_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedRoutingCodeChanged();
        }

        private void cbxBaseUnits_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.OnSelectedBaseUnitChanged();
        }

        private void BOMTargetControl_Load(object sender, EventArgs e)
        {
         
        }
    }
}
