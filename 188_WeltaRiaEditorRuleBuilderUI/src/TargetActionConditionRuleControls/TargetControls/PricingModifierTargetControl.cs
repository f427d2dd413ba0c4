/*
 * Lets the user pick the pricing modifier that a pricing rule targets from a drop-down bound to
 * AvailablePricingMods. Each pair in that list holds a display name as Key and the modifier ID as
 * a string Value. LoadRuleDetails selects the entry whose Value equals the rule's
 * TargetPriceModID, and SaveDetailsToRule parses the selected Value back into that ID and a new
 * PriceMod. A change of selection raises SelectedPricingModChanged, and the control itself never
 * adds entries to the list.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;


namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
	public partial class PricingModifierTargetControl : BaseControl
	{      
        #region events
        public event EventHandler SelectedPricingModChanged;
        #endregion

        #region data members
        // -------------- lists bound to controls on this form --------------
        private BindingList<KeyValuePair<string, string>> oAvailablePricingMods = new BindingList<KeyValuePair<string, string>>();
        #endregion

		#region constructors
		public PricingModifierTargetControl()
		{
			InitializeComponent();

            cbxPricingModifier.DisplayMember = "Key";
            cbxPricingModifier.ValueMember = "Value";
            cbxPricingModifier.DataSource = AvailablePricingMods;
		}
		#endregion

        #region properties
        public BindingList<KeyValuePair<string, string>> AvailablePricingMods
        {
            get { return oAvailablePricingMods; }
        }
        #endregion

        #region Functions
        /// <summary>
		/// The type of rule control that this control represents.
		/// </summary>
		public override RuleDetailControlTypes Type
		{
			get { return RuleDetailControlTypes.Target; }
        }

        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bReturn = true;

            // SelectedValue is null while the list is empty or no entry is selected.
            if (cbxPricingModifier.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a pricing modifier as a target.");
                bReturn = false;
            }

            return bReturn;
        }

        /// <summary>
		/// Selects the target pricing modifier of the pricing rule.
		/// </summary>
		/// <returns>Returns true if the load was successful; false otherwise.</returns>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            bool bReturn = true;

            // -------------------------
            // LOAD PRICING MODIFIER
            // -------------------------
            if (((PricingRule)SourceRule).TargetPriceModID > 0)
            {
                // ToString is needed because the bound values are strings: ID 42 becomes "42" to
                // match an entry's Value.
                cbxPricingModifier.SelectedValue = ((PricingRule)SourceRule).TargetPriceModID.ToString();
            }
            else
            {
                bReturn = false;
                LoadErrors.AddMessage("There is no target price mod specified for the rule being loaded.");
            }

            return bReturn;
        }

        /// <summary>
        /// Parses the selected Value back into TargetPriceModID and replaces TargetPriceMod with a
        /// new PriceMod that carries that ID, with the entry's Key as its Name. For the entry
        /// ("Discount", "42"), the rule gets ID 42 and Name "Discount".
        /// </summary>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool bReturn = true;

            // -------------------------
            // SAVE PRICING MODIFIER
            // -------------------------
            if (cbxPricingModifier.SelectedValue != null)
            {
                ((PricingRule)SourceRule).TargetPriceModID = Int32.Parse(cbxPricingModifier.SelectedValue.ToString());
                ((PricingRule)SourceRule).TargetPriceMod = new PriceMod();
                ((PricingRule)SourceRule).TargetPriceMod.ID = ((PricingRule)SourceRule).TargetPriceModID;
                ((PricingRule)SourceRule).TargetPriceMod.Name = ((KeyValuePair<string, string>)(cbxPricingModifier.SelectedItem)).Key;
            }
            else
            {
                // With nothing selected, the rule keeps its previous target and the same message
                // as validation is reported.
                bReturn = false;
                SaveErrors.AddMessage("Need to select a pricing modifier as a target.");
            }

            return bReturn;
        }

        /// <summary>
        /// Raised from SelectedIndexChanged, which also fires when LoadRuleDetails sets the
        /// selection.
        /// </summary>
        protected virtual void OnSelectedPricingModChanged()
        {
            if (SelectedPricingModChanged != null)
            {
                SelectedPricingModChanged(this, new EventArgs());
            }
        }
		#endregion

        #region control event handlers
        private void cbxPricingModifier_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedPricingModChanged();
        }
        private void cbxPricingModifier_SelectedValueChanged(object sender, EventArgs e)
        {
          
        }
        #endregion
    }
}
