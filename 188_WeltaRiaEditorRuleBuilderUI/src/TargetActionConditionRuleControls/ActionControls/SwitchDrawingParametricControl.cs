/*
 * Rule detail editor of the Action kind for switch-drawing-parametric rules, built on a drop-down
 * list bound to AvailableDrawingParametrics. Each list entry shows its Key and carries an int ID
 * as its Value. LoadRuleDetails selects the rule's current parametric by ID, AreRuleDetailsValid
 * requires that something is selected, and SaveDetailsToRule loads the ADrawingParametric for the
 * selected ID from the database and stores it on the rule. Combo selection changes are raised
 * again as SelectedDrawingParametricChanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.ActionControls
{
    public partial class SwitchDrawingParametricControl : BaseControl
    {
        public event EventHandler SelectedDrawingParametricChanged;
        /// <summary>
        /// This public field and the AvailableDrawingParametrics property refer to the same list.
        /// Because the combo is bound to it, adding pairs at any time updates the drop-down.
        /// </summary>
        public BindingList<KeyValuePair<string, int>> oAvailableDrawingParametrics = new BindingList<KeyValuePair<string, int>>();

        public SwitchDrawingParametricControl()
        {
            InitializeComponent();
            // Display and value members are set before DataSource so that binding uses them from
            // the start, and SelectedValue then returns the pair's int Value.
            this.cbxDrawingParametrics.DisplayMember = "Key";
            this.cbxDrawingParametrics.ValueMember = "Value";
            this.cbxDrawingParametrics.DataSource = this.AvailableDrawingParametrics;
        }

        /// <summary>
        /// Returns -1 when nothing is selected, for example while the list is still empty.
        /// Otherwise it unboxes the bound int ID.
        /// </summary>
        public int SelectedDrawingParametricID
        {
            get 
            {
                if (this.cbxDrawingParametrics.SelectedValue != null)
                {
                    return (int)this.cbxDrawingParametrics.SelectedValue;
                }
                else
                {
                    return -1;
                }
            }
        }
        public BindingList<KeyValuePair<string, int>> AvailableDrawingParametrics
        {
            get { return oAvailableDrawingParametrics; }
        }


        #region Overridden Properties and Public Methods
        public override RuleDetailControlTypes Type
        {
            get { return RuleDetailControlTypes.Action; }
        }
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bReturnValue = true;

            // Checks SelectedValue directly, so an empty or unselected combo fails validation with
            // one message.
            if (this.cbxDrawingParametrics.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a drawing parametric from the drop down.");
                bReturnValue = false;
            }

            return bReturnValue;
        }

        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            bool bReturnValue = true;

            // The rule type is checked before the cast to SetParametricDrawingRule, so a rule of
            // another type returns false with a message rather than throwing InvalidCastException.
            if (SourceRule.RuleType == SimpleRuleTypes.SwitchDrawingParametric)
            {
                if (((SetParametricDrawingRule)SourceRule).Parametric != null)
                {
                    // Selects the drop-down entry whose Value equals the rule's parametric ID, so
                    // the list should be filled before this is called.
                    this.cbxDrawingParametrics.SelectedValue = ((SetParametricDrawingRule)SourceRule).Parametric.ID;
                }
                else
                {
                    bReturnValue = false;
                    LoadErrors.AddMessage("There is no parametric available for the rule being loaded.");
                }
            }
            else
            {
                bReturnValue = false;
                LoadErrors.AddMessage("The rule type doesn't match a type the switch drawing parametric control expects.");
            }

            return bReturnValue;
        }

        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool bReturnValue = true;

            // Does not check the selection itself. With nothing selected it passes -1 to
            // GetFromDatabase, so callers should run AreRuleDetailsValid first.
            if (SourceRule.RuleType == SimpleRuleTypes.SwitchDrawingParametric)
            {
                ((SetParametricDrawingRule)SourceRule).Parametric = ADrawingParametric.GetFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, this.SelectedDrawingParametricID);
            }
            else
            {
                bReturnValue = false;
                SaveErrors.AddMessage("The rule type doesn't match a type the switch drawing parametic can save to.");
            }

            return bReturnValue;
        }
        #endregion

        #region Event Handlers
        protected virtual void OnSelectedDrawingParametricChanged()
        {
            if (this.SelectedDrawingParametricChanged != null)
            {
                this.SelectedDrawingParametricChanged(this, new EventArgs());
            }
        }
        /// <summary>
        /// SelectedIndexChanged also fires on programmatic changes, such as binding the list or
        /// LoadRuleDetails setting SelectedValue, so listeners hear about those too.
        /// </summary>
        private void cbxDrawingParametrics_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedDrawingParametricChanged();
        }
        #endregion
    }
}
