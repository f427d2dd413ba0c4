/*
 * A user control for a rule action that changes either the product type or the shape of a
 * template. Two radio buttons choose the mode, and each combo box is bound to a list of name/value
 * pairs that callers fill in. The rule-detail overrides check the controls, copy a SimpleRule's
 * target into them, and write the choice back. Control events are re-raised as this control's own
 * events.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRia;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    public partial class TransformActionControl : BaseControl
    {
        /// <summary>
        /// Lists of display names and enum values; DisplayMember and ValueMember make each combo's
        /// SelectedValue return the enum.
        /// </summary>
        private BindingList<KeyValuePair<string, ProductTypes>> oAvailableProductTypes = new BindingList<KeyValuePair<string, ProductTypes>>();
        private BindingList<KeyValuePair<string, WindowTypes>> oAvailableShapes = new BindingList<KeyValuePair<string, WindowTypes>>();

        public TransformActionControl()
        {
            InitializeComponent();

            cbxProductType.DisplayMember = "Key";
            cbxProductType.ValueMember = "Value";
            // DataSource is set after the member names, so the bound combo uses Key for display
            // and Value for its value.
            cbxProductType.DataSource = AvailableProductTypes;

            cbxShape.DisplayMember = "Key";
            cbxShape.ValueMember = "Value";
            cbxShape.DataSource = AvailableShapes;


        }

        public BindingList<KeyValuePair<string, ProductTypes>> AvailableProductTypes
        {
            get { return oAvailableProductTypes; }
        }
        
        public BindingList<KeyValuePair<string, WindowTypes>> AvailableShapes
        {
            get { return oAvailableShapes; }
        }

        public event EventHandler TransformTypeChanged;
        public event EventHandler SelectedProductTypeChanged;
        public event EventHandler SelectedShapeChanged;


        public override RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.Action; }
        }

        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool isValid = true;

            // Each check adds its own message, so several problems can be reported at once.
            if (!radChangeProductType.Checked && !radChangeShape.Checked)
            {
                ValidationErrors.AddMessage("Need to select what type of template to change.");
                isValid = false;
            }

            if (radChangeProductType.Checked && cbxProductType.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a product type from the drop down options.");
                isValid = false;
            }

            if (radChangeShape.Checked && cbxShape.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a shape from the drop down options.");
                isValid = false;
            }
            
            return isValid;
        }

        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            bool loaded = true;

            //Set transform type selection
            if (SourceRule.TargetProductType != ProductTypes.None)
            {
                radChangeProductType.Checked = true;
                // The matching pair must already be in AvailableProductTypes for the combo to show
                // it.
                cbxProductType.SelectedValue = SourceRule.TargetProductType;
            }
            else if (SourceRule.TargetShape != WindowTypes.Undefined)
            {
                radChangeShape.Checked = true;
                cbxShape.SelectedValue = SourceRule.TargetShape;
            }

            return loaded;
        }

        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool saved = true;

            //Clear any existing transform settings
            SourceRule.TargetProductType = ProductTypes.None;
            SourceRule.TargetShape = WindowTypes.Undefined;

            //Save new transform settings
            if (radChangeProductType.Checked)
            {
                // The unboxing cast relies on AreRuleDetailsValid having made sure a value is
                // selected.
                SourceRule.TargetProductType = (ProductTypes)cbxProductType.SelectedValue;
            }
            else if (radChangeShape.Checked)
            {
                SourceRule.TargetShape = (WindowTypes)cbxShape.SelectedValue;
            }
            else
            {
                saved = false;
                SaveErrors.AddMessage("No template type was selected.");
            }
            
            //Return saved state
            return saved;
        }

        /// <summary>
        /// Switching radios raises CheckedChanged on both buttons, so this can run twice; each run
        /// works from the current Checked state.
        /// </summary>
        protected virtual void OnTransformTypeChanged()
        {
            //Hide all panels
            pnlProductType.Visible = false;
            pnlShape.Visible = false;

            //Show panel for selected transform option
            if (radChangeProductType.Checked)
            {
                pnlProductType.Visible = true;
            }
            else if (radChangeShape.Checked)
            {
                pnlShape.Visible = true;
            }
            
            //Raise event
            if (TransformTypeChanged != null)
            {
                TransformTypeChanged(this, new EventArgs());
            }
        }
        protected virtual void OnSelectedProductTypeChanged()
        {
            //Raise event
            if (SelectedProductTypeChanged != null)
            {
                SelectedProductTypeChanged(this, new EventArgs());
            }
        }
        protected virtual void OnSelectedShapeChanged()
        {
            //Raise event
            if (SelectedShapeChanged != null)
            {
                SelectedShapeChanged(this, new EventArgs());
            }
        }
        
        private void radChangeProductType_CheckedChanged(object sender, EventArgs e)
        {
            OnTransformTypeChanged();
        }
        private void radChangeShape_CheckedChanged(object sender, EventArgs e)
        {
            OnTransformTypeChanged();
        }
        private void cbxProductType_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedProductTypeChanged();
        }
        private void cbxShape_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedShapeChanged();
        }
    }
}
