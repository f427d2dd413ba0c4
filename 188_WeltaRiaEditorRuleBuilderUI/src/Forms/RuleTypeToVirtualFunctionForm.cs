/*
 * Dialog that maps each rule type to a set of BOM virtual functions, built on a
 * RuleTypeToVirtualFunctionControl. The constructor fills the control's left list with eight fixed
 * name/enum pairs and its right list with every pair returned by
 * CoreRoutines.GetBOMVirtualFunctions(). On load the first rule type is selected. Each change of
 * rule type clears the function selection and reselects the functions that the per-type overload
 * returns. Save sends the selected functions with the current rule type to
 * CoreRoutines.SaveRuleTypeToVirtualFunctionAssignments, and Done closes the dialog with OK
 * without saving.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.ComponentModel;
using WeltaRiaEditor.TemplatesLogicCore;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.Forms
{
    public class RuleTypeToVirtualFunctionForm : Form
    {
        private System.ComponentModel.IContainer components = null;
        private Panel panel1;
        private Button btnDone;
        private RuleTypeToVirtualFunctionControl ctlRuleTypeToVirtualFunction;
        private Button btnSave;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnDone = new System.Windows.Forms.Button();
            this.ctlRuleTypeToVirtualFunction = new WeltaRiaEditor.RuleBuilder.UI.RuleTypeToVirtualFunctionControl();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnSave);
            this.panel1.Controls.Add(this.btnDone);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel1.Location = new System.Drawing.Point(0, 432);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(636, 24);
            this.panel1.TabIndex = 1;
            // 
            // btnSave
            // 
            this.btnSave.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnSave.Location = new System.Drawing.Point(486, 0);
            this.btnSave.Name = "btnSave";
            this.btnSave.Size = new System.Drawing.Size(75, 24);
            this.btnSave.TabIndex = 2;
            this.btnSave.Text = "Save";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnDone
            // 
            this.btnDone.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnDone.Location = new System.Drawing.Point(561, 0);
            this.btnDone.Name = "btnDone";
            this.btnDone.Size = new System.Drawing.Size(75, 24);
            this.btnDone.TabIndex = 1;
            this.btnDone.Text = "Done";
            this.btnDone.UseVisualStyleBackColor = true;
            this.btnDone.Click += new System.EventHandler(this.btnDone_Click);
            // 
            // ctlRuleTypeToVirtualFunction
            // 
            this.ctlRuleTypeToVirtualFunction.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctlRuleTypeToVirtualFunction.Location = new System.Drawing.Point(0, 0);
            this.ctlRuleTypeToVirtualFunction.Name = "ctlRuleTypeToVirtualFunction";
            this.ctlRuleTypeToVirtualFunction.Size = new System.Drawing.Size(636, 432);
            this.ctlRuleTypeToVirtualFunction.TabIndex = 2;
            this.ctlRuleTypeToVirtualFunction.RuleTypeSelectionChanged += new System.EventHandler(this.ctlRuleTypeToVirtualFunction_RuleTypeSelectionChanged);
            // 
            // RuleTypeToVirtualFunctionForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(636, 456);
            this.Controls.Add(this.ctlRuleTypeToVirtualFunction);
            this.Controls.Add(this.panel1);
            this.Name = "RuleTypeToVirtualFunctionForm";
            this.Text = "Rule Type to Virtual Function Assignments";
            this.Load += new System.EventHandler(this.RuleTypeToVirtualFunctionForm_Load);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion


        public RuleTypeToVirtualFunctionForm()
        {
            InitializeComponent();

            // The order of these adds sets the grid's row order, and index 0 ("Window Assembly
            // Instruction Value") is the type the Load handler selects first.
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Assembly Instruction Value", SimpleRuleTypes.WindowAssmInstrValue));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Code", SimpleRuleTypes.WindowPartCode));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Instruction Value", SimpleRuleTypes.WindowPartInstrValue));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Window Part Value", SimpleRuleTypes.WindowPartValue));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Assembly Instruction Value", SimpleRuleTypes.WrappingAssmInstrValue));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Code", SimpleRuleTypes.WrappingPartCode));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Instruction Value", SimpleRuleTypes.WrappingPartInstrValue));
            this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes.Add(new KeyValuePair<string, SimpleRuleTypes>("Wrapping Part Value", SimpleRuleTypes.WrappingPartValue));

            // These pairs are shared with the later calls: the grid shows each Key, restoring a
            // selection matches rows by Key, and saving sends each Value.
            foreach (KeyValuePair<string, string> oPair in CoreRoutines.GetBOMVirtualFunctions())
            {
                this.ctlRuleTypeToVirtualFunction.AvailableVirtualFunctions.Add(oPair);
            }
        }

        protected virtual void OnSaveAssignment()
        {
            // If no rule type row is selected, GetSelectedRuleType returns an empty-key pair, so
            // this yields default(SimpleRuleTypes) and does not throw.
            SimpleRuleTypes eRuleType = this.ctlRuleTypeToVirtualFunction.GetSelectedRuleType().Value;
            List<string> oVirtualFunctions = new List<string>();
            foreach (KeyValuePair<string, string> oPair in this.ctlRuleTypeToVirtualFunction.GetSelectedVirtualFunctions())
            {
                // Only the Value of each selected pair goes into the saved list.
                oVirtualFunctions.Add(oPair.Value);
            }

            // A confirmation appears only when the save returns true; a false return shows nothing
            // here.
            if (CoreRoutines.SaveRuleTypeToVirtualFunctionAssignments(eRuleType, oVirtualFunctions))
            {
                MessageBox.Show(this, "Virtual function assignments saved.", "Save Confirmation", MessageBoxButtons.OK);
            }
        }

        private void btnDone_Click(object sender, EventArgs e)
        {
            // DialogResult is set before Close so that a caller using ShowDialog gets OK back.
            // Unsaved selection changes are dropped.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();
        }
        private void btnSave_Click(object sender, EventArgs e)
        {
            OnSaveAssignment();
        }
        private void RuleTypeToVirtualFunctionForm_Load(object sender, EventArgs e)
        {
            // Index 0 always exists because the constructor adds eight types. Selecting a row
            // raises the control's RuleTypeSelectionChanged, which runs the handler below and
            // marks that type's functions.
            this.ctlRuleTypeToVirtualFunction.SetSelectedRuleType(this.ctlRuleTypeToVirtualFunction.AvailableRuleTypes[0].Value);
        }
        private void ctlRuleTypeToVirtualFunction_RuleTypeSelectionChanged(object sender, EventArgs e)
        {
            // Clearing first keeps functions selected for the previous rule type from carrying
            // over to the new one.
            this.ctlRuleTypeToVirtualFunction.ClearVirtualFunctionSelection();
            KeyValuePair<string, SimpleRuleTypes> oSelectedRuleTypePair = this.ctlRuleTypeToVirtualFunction.GetSelectedRuleType();
            // Rows are matched by Key, so a returned key that has no row in the grid selects
            // nothing.
            foreach (KeyValuePair<string, string> oPair in CoreRoutines.GetBOMVirtualFunctions(oSelectedRuleTypePair.Value))
            {
                this.ctlRuleTypeToVirtualFunction.SetVirtualFunctionSelectedState(oPair.Key, true);
            }
        }
    }
}
