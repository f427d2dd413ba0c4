/*
 * A modal picker that lists label and condition-type pairs supplied by the caller, then reports
 * which type was chosen. The caller fills AvailableQuestionTypes before showing the form. OK stays
 * disabled until the list box has a selection. Enter and Escape trigger OK and Cancel through
 * AcceptButton and CancelButton.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.Forms
{
    /// <summary>
    /// Asks how a question becomes a condition (for example multi-choice or free numeric), from the
    /// types offered; OK needs a choice.
    /// </summary>
    public class SelectQuestionTypeForm : Form
    {
        /// <summary>
        /// The list box is bound to this BindingList, so pairs the caller adds after construction
        /// appear without rebinding.
        /// </summary>
        private readonly BindingList<KeyValuePair<String, QuestionConditionTypes>> oAvailableQuestionTypes = new BindingList<KeyValuePair<String, QuestionConditionTypes>>();
        private readonly ListBox lbxQuestionTypes = new ListBox { Dock = DockStyle.Fill, DisplayMember = "Key", ValueMember = "Value" };
        private readonly Button btnOK = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right, Enabled = false };
        private readonly Button btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };

        public SelectQuestionTypeForm()
        {
            Panel pnlButtons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            pnlButtons.Controls.Add(this.btnOK);
            pnlButtons.Controls.Add(this.btnCancel);
            this.Controls.Add(this.lbxQuestionTypes);
            this.Controls.Add(pnlButtons);
            this.Text = "Question Condition Type";
            this.AcceptButton = this.btnOK;
            this.CancelButton = this.btnCancel;
            this.lbxQuestionTypes.DataSource = this.oAvailableQuestionTypes;
            // OK is enabled or disabled on each selection change, so it follows whether any item
            // is currently chosen.
            this.lbxQuestionTypes.SelectedIndexChanged += (sender, e) => this.btnOK.Enabled = this.lbxQuestionTypes.SelectedItem != null;
        }

        public BindingList<KeyValuePair<String, QuestionConditionTypes>> AvailableQuestionTypes
        {
            get { return this.oAvailableQuestionTypes; }
        }

        /// <summary>
        /// NotSpecified while nothing is chosen.
        /// </summary>
        public QuestionConditionTypes SelectedQuestionConditionType
        {
            // The cast holds because the list box's only data source is oAvailableQuestionTypes.
            get { return this.lbxQuestionTypes.SelectedItem == null ? QuestionConditionTypes.NotSpecified : ((KeyValuePair<String, QuestionConditionTypes>)this.lbxQuestionTypes.SelectedItem).Value; }
        }
    }
}
