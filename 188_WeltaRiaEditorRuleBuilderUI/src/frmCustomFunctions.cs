/*
 * Shows a dialog that lists the custom functions of the type picked in a combo box for one fixed
 * context ID, and lets the user add, rename and delete them through CoreRoutines. The list box is
 * bound to the string pairs returned by CoreRoutines.GetCustomFunctions: each key is the display
 * name and each value is the ID as text. After each add, save or confirmed delete, the list is
 * reloaded for the current type. Changing the combo box's selection drives the reload, and the
 * constructor's last step triggers the first one.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    /// <summary>
    /// Lists the custom functions of one type in a rule's context (a pricing rule's price book, or
    /// every book for 0), and adds, renames and deletes them in the CustomFunctions table.
    /// </summary>
    public class frmCustomFunctions : Form
    {
        /// <summary>
        /// Context passed in by the caller, used as the lookup key for the list and stored as
        /// PriceBookID on added functions.
        /// </summary>
        private readonly int iContextID;
        private readonly ComboBox cbxFunctionType = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };
        private readonly ListBox lbxFunctions = new ListBox { Dock = DockStyle.Fill, DisplayMember = "Key", ValueMember = "Value" };
        private readonly TextBox tbxName = new TextBox { Dock = DockStyle.Top };
        private readonly TextBox tbxDescription = new TextBox { Dock = DockStyle.Top, Multiline = true, Height = 60 };

        public frmCustomFunctions(SimpleRuleTypes RuleType, int ContextID)
        {
            iContextID = ContextID;
            Text = "Custom Functions for " + RuleType + " Rules";
            Size = new System.Drawing.Size(420, 400);
            StartPosition = FormStartPosition.CenterParent;

            FlowLayoutPanel pnlButtons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 32, FlowDirection = FlowDirection.RightToLeft };
            Button btnClose = new Button { Text = "Close", DialogResult = DialogResult.OK };
            Button btnDelete = new Button { Text = "Delete" };
            Button btnSave = new Button { Text = "Save" };
            Button btnAdd = new Button { Text = "Add" };
            // With right-to-left flow, Close sits at the right edge and Add ends up leftmost.
            pnlButtons.Controls.AddRange(new Control[] { btnClose, btnDelete, btnSave, btnAdd });
            // Docking runs from the last-added control back. The button panel takes the bottom,
            // then the combo, name and description stack from the top, and the list box, added
            // first, fills what is left.
            Controls.Add(lbxFunctions);
            Controls.Add(tbxDescription);
            Controls.Add(tbxName);
            Controls.Add(cbxFunctionType);
            Controls.Add(pnlButtons);
            AcceptButton = btnClose;

            // NotSet is kept out of the choices, so CurrentType only ever casts one of the listed
            // types.
            foreach (CustomFunctionTypes oType in Enum.GetValues(typeof(CustomFunctionTypes)))
                if (oType != CustomFunctionTypes.NotSet)
                    cbxFunctionType.Items.Add(oType);
            cbxFunctionType.SelectedIndexChanged += (sender, e) => ReloadFunctions();
            // Selecting a pair copies only its key into the name box. The description box keeps
            // whatever was typed.
            lbxFunctions.SelectedIndexChanged += (sender, e) => tbxName.Text = lbxFunctions.SelectedItem == null ? "" : ((KeyValuePair<string, string>)lbxFunctions.SelectedItem).Key;
            btnAdd.Click += (sender, e) => AddFunction();
            btnSave.Click += (sender, e) => SaveFunction();
            btnDelete.Click += (sender, e) => DeleteFunction();
            // Set after the handlers are wired, so the change event fires and loads the first
            // type's functions.
            cbxFunctionType.SelectedIndex = 0;
        }

        private CustomFunctionTypes CurrentType
        {
            get { return (CustomFunctionTypes)cbxFunctionType.SelectedItem; }
        }

        private void ReloadFunctions()
        {
            lbxFunctions.DataSource = CoreRoutines.GetCustomFunctions(CurrentType, iContextID);
        }

        private void AddFunction()
        {
            // Names that are empty or only whitespace are ignored. The name is stored trimmed and
            // the description as typed.
            if (tbxName.Text.Trim().Length == 0)
                return;
            // ID 0 is passed for a function that has no stored row yet.
            CustomFunction oFunction = new CustomFunction(0, tbxName.Text.Trim(), CurrentType);
            oFunction.PriceBookID = iContextID;
            oFunction.Description = tbxDescription.Text;
            CoreRoutines.AddCustomFunction(oFunction);
            ReloadFunctions();
        }

        private void SaveFunction()
        {
            if (lbxFunctions.SelectedItem == null || tbxName.Text.Trim().Length == 0)
                return;
            // SelectedValue is the pair's value, the ID in string form, so it is parsed back to an
            // int.
            CustomFunction oFunction = new CustomFunction(int.Parse((string)lbxFunctions.SelectedValue), tbxName.Text.Trim(), CurrentType);
            oFunction.Description = tbxDescription.Text;
            CoreRoutines.UpdateCustomFunction(oFunction);
            ReloadFunctions();
        }

        private void DeleteFunction()
        {
            if (lbxFunctions.SelectedItem == null)
                return;
            // The ID is read before the prompt, and nothing is deleted unless the user answers
            // Yes.
            int iID = int.Parse((string)lbxFunctions.SelectedValue);
            if (MessageBox.Show(this, "Delete the custom function \"" + ((KeyValuePair<string, string>)lbxFunctions.SelectedItem).Key + "\"?", "Custom Functions", MessageBoxButtons.YesNo) == DialogResult.Yes)
            {
                CoreRoutines.DeleteCustomFunction(iID);
                ReloadFunctions();
            }
        }
    }
}
