using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    public partial class DrawingParameterTargetControl : BaseControl
    {
        public event EventHandler SourceParametricChanged;
        public event EventHandler SelectedDrawingParameterChanged;
        #region Constructors
        /// <summary>
        /// Here the list holds KeyValuePair&lt;string, int&gt;, so SelectedValue is a boxed int
        /// rather than the string IDs used by the pricing modifier list.
        /// </summary>
        public DrawingParameterTargetControl()
        {
            InitializeComponent();
            cbxDrawingParameter.DisplayMember = "Key";
            cbxDrawingParameter.ValueMember = "Value";
            cbxDrawingParameter.DataSource = AvailableDrawingParameters;
        }
        #endregion

        #region data members
        // -------------- lists bound to controls on this form --------------
        private BindingList<KeyValuePair<string, int>> oAvailableDrawingParameters = new BindingList<KeyValuePair<string, int>>();
        private ADrawingParametric oSourceParametric;
        #endregion

        #region Properties
        public BindingList<KeyValuePair<string, int>> AvailableDrawingParameters
        {
            get { return oAvailableDrawingParameters; }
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
        /// <summary>
        /// Checks that the control has ALL the required data
        /// </summary>
        /// <param name="SourceRule">Rule thats being checked</param>
        /// <param name="ValidationErrors">Collection of Validation Errors</param>
        /// <returns>Returns true if the data is valid</returns>
        public override bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors)
        {
            bool bReturn = true;

            if (cbxDrawingParameter.SelectedValue == null)
            {
                ValidationErrors.AddMessage("Need to select a drawing parameter as a target.");
                bReturn = false;
            }

            return bReturn;
        }
        /// <summary>
        /// Loads the controls with the data from the Rule
        /// </summary>
        /// <param name="SourceRule"> Rule to be loaded from</param>
        /// <param name="LoadErrors"> Any errors encountered while trying to load the data</param>
        public override bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors)
        {
            bool bReturn = true;
            // RuleType is checked before casting, so other rule kinds produce a load error instead
            // of an InvalidCastException.
            if (SourceRule.RuleType == SimpleRuleTypes.SetDrawingParameterValue)
            {
                if (((SetParameterValueDrawingRule)SourceRule).Parameter != null)
                {
                     // Selects the item whose Value equals Parameter.ID. If that ID is not in
                     // AvailableDrawingParameters, no load error is added here.
                     cbxDrawingParameter.SelectedValue =((SetParameterValueDrawingRule)SourceRule).Parameter.ID;
                }
                else
                {
                    bReturn = false;
                    LoadErrors.AddMessage("There is no parameter for the set drawing parameter value rule being loaded.");
                }
            }
            else
            {
                bReturn = false;
                LoadErrors.AddMessage("The rule type being loaded is not valid for a drawing parameter target.");
            }

            return bReturn;
        }
        /// <summary>
        /// Saves Details from the control to the rule
        /// </summary>
        /// <param name="SourceRule">Rule the data is being saved to</param>
        /// <param name="SaveErrors">any errors encountered while trying to save the data</param>
        public override bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors)
        {
            bool bReturn = true;
            
            // -------------------------
            // SAVE PARAMETER
            // -------------------------
            if (SourceRule.RuleType == SimpleRuleTypes.SetDrawingParameterValue)
            {
                // The parameter is read back from the database by the selected Value within
                // SourceParametric, so the rule stores the looked-up object rather than the list
                // entry. With nothing selected, unboxing the null SelectedItem throws
                // NullReferenceException. The catch turns that, and any lookup failure, into a
                // save error carrying the exception message.
                try
                {
                    ((SetParameterValueDrawingRule)SourceRule).Parameter = ADrawingParametricParameter.GetFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString,
                        ((KeyValuePair<string, int>)cbxDrawingParameter.SelectedItem).Value, SourceParametric);
                }
                catch (Exception ex)
                {
                    bReturn = false;
                    SaveErrors.AddMessage("An error occured while looking up the selected parameter to save.  " + ex.Message); 
                }
            }
            else
            {
                bReturn = false;
                SaveErrors.AddMessage("The rule type being save to is not valid for a drawing parameter target.");
            }

            return bReturn;
        }
        /// <summary>
        /// The Drawing Parameteric to that we are using to find parameters for the target control
        /// </summary>
        public ADrawingParametric SourceParametric
        {
            get { return oSourceParametric; }
            set 
            {
                // Listeners are notified only when the value actually differs, so assigning the
                // same parametric again raises nothing.
                if (oSourceParametric != value)
                {
                    oSourceParametric = value;
                    OnSourceParametricChanged();
                }
            }
        }
        /// <summary>
        /// Gets the Selected Parameter
        /// </summary>
        public ADrawingParametricParameter GetSelectedParameter()
        {
           // Nothing is caught here: an empty selection or a failed lookup throws to the caller.
           // Each call queries the database again.
           return ADrawingParametricParameter.GetFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString,
                        ((KeyValuePair<string, int>)cbxDrawingParameter.SelectedItem).Value, SourceParametric);
        }

        protected virtual void OnSourceParametricChanged()
        {
            if (SourceParametricChanged != null)
            {
                SourceParametricChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Raises SelectedDrawingParameterChanged. It is called from the combo's
        /// SelectedIndexChanged handler, which includes index changes made by LoadRuleDetails.
        /// </summary>
        protected virtual void OnSelectedPricingModChanged()
        {
            if (SelectedDrawingParameterChanged != null)
            {
                SelectedDrawingParameterChanged(this, new EventArgs());
            }
        }
        #endregion

        #region control event handlers
        private void cbxDrawingParameter_SelectedIndexChanged(object sender, EventArgs e)
        {
            OnSelectedPricingModChanged();
        }
        #endregion
    }
}
