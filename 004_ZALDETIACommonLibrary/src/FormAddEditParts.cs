/*
 * Modal dialog that collects one part's ID, value, description, warehouse location, machine group
 * name and the special-order and purchased flags. The constructor fills the controls from
 * FormAddEditPartsParameters, using either an existing part or blank defaults. It then loads the
 * description choices through the MultiLevelBomViewerParameters.GetPartNames delegate. Accept runs
 * ValidateForm, and only when that passes does it build a fresh MultilevelBomPart in newPart, set
 * DialogResult to OK and hide, so the caller reads newPart afterwards. The part-name search button
 * raises SearchPartNamesButtonClick and expects the handler to leave its answer in
 * SearchPartNamesResult before returning.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.CommonLibrary
{
    class FormAddEditParts : Form
    {
        /// <summary>
        /// Ties F1 and the title-bar Help button to the topic below in the .chm file; it is
        /// configured in the constructor.
        /// </summary>
        HelpProvider     hpHelpProvider;

        // Path and file names for our .chm file.
        const string HELP_FILE_NAME  = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Add_New_Part_Form.htm";

        /// <summary>
        /// Written by the SearchPartNamesButtonClick handler; btnSearchName_Click copies a
        /// non-empty value into txtID and then clears it.
        /// </summary>
        public string SearchPartNamesResult;

        // Required designer variable.

        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox txtID;
        private System.Windows.Forms.TextBox txtValue;
        private System.Windows.Forms.TextBox txtWarehouse;
        private System.Windows.Forms.TextBox txtMachine;
        private System.Windows.Forms.CheckBox chkPurchased;
        private System.Windows.Forms.CheckBox chkSpecialOrder;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Button btnCancel;
        private Button btnSearchName;
        private ComboBox cboDescription;
        /// <summary>
        /// Output of the dialog: it holds the passed-in part until Accept replaces it with a newly
        /// built part, and ValidateForm reads it to decide whether the machine field is required.
        /// </summary>
        public MultilevelBomPart newPart;
        /// <summary>
        /// Raised synchronously from btnSearchName_Click; the button is hidden when
        /// HasCalnoVioConnection is false.
        /// </summary>
        public event EventHandler SearchPartNamesButtonClick;

        public FormAddEditParts( FormAddEditPartsParameters parameters)
        {
            // Required designer logic
            InitializeComponent();

            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = FormAddEditParts.HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, FormAddEditParts.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // The title doubles as the mode flag, since ValidateForm compares it with "Edit Part";
            // any other mode keeps the title from the resources.
            if (parameters.Mode == "Edit")
            {
                this.Text = parameters.Mode + " Part";
            }
            else if (parameters.Mode == "Add")
            {
                this.Text = parameters.Mode + " New Part";
            }

            if (parameters.Part != null)
            {
                this.txtID.Text = parameters.Part.ID;
                this.txtValue.Text = parameters.Part.Value.ToString();
                this.cboDescription.Text = parameters.Part.Description;
                this.txtWarehouse.Text = parameters.Part.WarehouseLocation;
                // A part may have no machine; then the machine box keeps whatever the designer
                // gave it.
                if (parameters.Part.Machine != null)
                {
                    this.txtMachine.Text = parameters.Part.Machine.GroupName;
                }
                this.chkSpecialOrder.Checked = parameters.Part.SpecialOrder;
                this.chkPurchased.Checked = parameters.Part.Purchased;
                // Keeping the original part lets ValidateForm know whether it had a machine name;
                // when no part is passed, newPart stays null here.
                this.newPart = parameters.Part;
            }
            else
            {
                this.txtID.Text = "";
                // A new part starts with "0.0", which ValidateForm rejects as zero, so the user
                // must type a nonzero value before Accept succeeds.
                this.txtValue.Text = "0.0";
                this.cboDescription.Text = "";
                this.txtWarehouse.Text = "";
                this.txtMachine.Text = "";
                this.chkSpecialOrder.Checked = false;
                this.chkPurchased.Checked = false;
            }
            this.txtID.Select();
            ResetErrorProvider();
            // Runs after the text fields are filled; the description options depend on the brand
            // ID.
            LoadDescriptionComboOptions(parameters.PkBrandID);

            // Searching part names needs the CalnoVio connection, so the button is hidden
            // without it.
            btnSearchName.Visible = parameters.HasCalnoVioConnection;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditParts));
            this.label3 = new System.Windows.Forms.Label();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.txtID = new System.Windows.Forms.TextBox();
            this.txtValue = new System.Windows.Forms.TextBox();
            this.txtWarehouse = new System.Windows.Forms.TextBox();
            this.txtMachine = new System.Windows.Forms.TextBox();
            this.chkPurchased = new System.Windows.Forms.CheckBox();
            this.chkSpecialOrder = new System.Windows.Forms.CheckBox();
            this.btnAccept = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.btnSearchName = new System.Windows.Forms.Button();
            this.cboDescription = new System.Windows.Forms.ComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // txtID
            // 
            resources.ApplyResources(this.txtID, "txtID");
            this.txtID.Name = "txtID";
            // 
            // txtValue
            // 
            resources.ApplyResources(this.txtValue, "txtValue");
            this.txtValue.Name = "txtValue";
            this.txtValue.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.txtValue_KeyPress);
            // 
            // txtWarehouse
            // 
            resources.ApplyResources(this.txtWarehouse, "txtWarehouse");
            this.txtWarehouse.Name = "txtWarehouse";
            // 
            // txtMachine
            // 
            resources.ApplyResources(this.txtMachine, "txtMachine");
            this.txtMachine.Name = "txtMachine";
            // 
            // chkPurchased
            // 
            resources.ApplyResources(this.chkPurchased, "chkPurchased");
            this.chkPurchased.Name = "chkPurchased";
            // 
            // chkSpecialOrder
            // 
            resources.ApplyResources(this.chkSpecialOrder, "chkSpecialOrder");
            this.chkSpecialOrder.Name = "chkSpecialOrder";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnSave");
            this.btnAccept.Name = "btnSave";
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // btnSearchName
            // 
            resources.ApplyResources(this.btnSearchName, "btnSearchName");
            this.btnSearchName.Name = "btnSearchName";
            this.btnSearchName.UseVisualStyleBackColor = true;
            this.btnSearchName.Click += new System.EventHandler(this.btnSearchName_Click);
            // 
            // cboDescription
            // 
            resources.ApplyResources(this.cboDescription, "cboDescription");
            this.cboDescription.FormattingEnabled = true;
            this.cboDescription.Name = "cboDescription";
            // 
            // FormAddEditParts
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.cboDescription);
            this.Controls.Add(this.btnSearchName);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnAccept);
            this.Controls.Add(this.chkSpecialOrder);
            this.Controls.Add(this.chkPurchased);
            this.Controls.Add(this.txtMachine);
            this.Controls.Add(this.txtWarehouse);
            this.Controls.Add(this.txtValue);
            this.Controls.Add(this.txtID);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddEditParts";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        /// <summary>
        /// On invalid input nothing else happens: the error icons set by ValidateForm stay visible
        /// and the dialog stays open.
        /// </summary>
        private void btnAccept_Click(object sender, System.EventArgs e)
        {
            // validate data
            if (ValidateForm())
            {
                // A new object is built even in Edit mode, so the part the caller passed in is not
                // modified here and the caller gets a separate part.
                newPart = new MultilevelBomPart();
                newPart.ID= txtID.Text.Trim();
                // ValidateForm has already confirmed that TryParse succeeds on this same trimmed
                // text, so Parse here does not throw.
                newPart.Value = float.Parse(txtValue.Text.Trim());
                newPart.SpecialOrder = chkSpecialOrder.Checked;
                newPart.Purchased = chkPurchased.Checked;
                newPart.Description = cboDescription.Text.Trim();
                newPart.WarehouseLocation = txtWarehouse.Text.Trim();
                // A blank machine box leaves Machine unassigned instead of creating a group with
                // an empty name.
                if (txtMachine.Text.Trim() != "")
                {
                    newPart.Machine = new MachineGroup();
                    newPart.Machine.GroupName = txtMachine.Text.Trim();
                }                 

                // set dialog result and hide;
                this.DialogResult = DialogResult.OK;
                // Hiding after setting DialogResult hands control back to the caller, which then
                // reads newPart.
                this.Hide();
            }
        }

        /// <summary>
        /// Checks every rule rather than stopping at the first failure, so all offending fields
        /// show an icon at once; returns true only when none failed.
        /// </summary>
        private bool ValidateForm()
        {
            bool valid = true;

            ResetErrorProvider();

            if (this.txtID.Text.Trim() == "")
            {
                this.errorProvider1.SetError(this.txtID, "ID must be filled");
                valid = false;
            }

            // Empty and "." are tested first so the parse never sees them. Zero is rejected
            // just like a blank value.
            float parsedValue;
            if (this.txtValue.Text.Trim() == "" || this.txtValue.Text.Trim() == "."
                || !float.TryParse(this.txtValue.Text.Trim(), out parsedValue) || parsedValue == 0)
            {
                this.errorProvider1.SetError(this.txtValue, "Value must be filled with number");
                valid = false;
            }
            // Edit mode is detected from the title set in the constructor; in Add mode the machine
            // box may be left blank.
            if (this.Text == "Edit Part")
            {
                // Only a part that arrived with a named machine group makes the field required;
                // for example, a group name cleared to blank is rejected, while a part that had no
                // machine may stay blank.
                if (newPart != null && newPart.Machine != null)
                {
                    // Don't require machine name on edit part window if there was no machine name to begin with.
                    if (newPart.Machine.GroupName != "" && this.txtMachine.Text.Trim() == "")
                    {                        
                            this.errorProvider1.SetError(this.txtMachine, "Machine must be filled");
                            valid = false;                        
                    }
                }
            }

            return valid;
        }

        /// <summary>
        /// An empty message removes the icon; only the three fields that ValidateForm checks are
        /// cleared.
        /// </summary>
        private void ResetErrorProvider()
        {
            this.errorProvider1.SetError(this.txtID, string.Empty);
            this.errorProvider1.SetError(this.txtValue, string.Empty);
            this.errorProvider1.SetError(this.txtMachine, string.Empty);
        }

        /// <summary>
        /// Setting Handled to true swallows the key, so IsNumber returns true for keys that must be
        /// blocked.
        /// </summary>
        private void txtValue_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            e.Handled = IsNumber(e.KeyChar, txtValue.Text);
        }

        /// <summary>
        /// Returns false for keys to let through: backspace, the digits, and a decimal point only
        /// while the text has none yet. Everything else, such as a minus sign or a second point,
        /// returns true and is blocked.
        /// </summary>
        private bool IsNumber(Char pChr, String pTxt)
        {
            if (pChr == 8)
            {  //Back Space
                return false;
            }
            else if (pChr >= 48 && pChr <= 57)
            { // 0 ~ 9                             
                return false;
            }
            else if (pChr == 46 && pTxt.IndexOf(".", 0) == -1)
                return false;

            return true;
        }

        /// <summary>
        /// When no handler is attached, the click does nothing.
        /// </summary>
        private void btnSearchName_Click(object sender, EventArgs e)
        {
            if (SearchPartNamesButtonClick != null)
            {
                SearchPartNamesButtonClick(sender, e);

                if (!String.IsNullOrEmpty(SearchPartNamesResult))
                {
                    this.txtID.Text = SearchPartNamesResult;
                    // Clearing the result stops a later click, whose handler sets nothing, from
                    // reapplying the old ID.
                    SearchPartNamesResult = String.Empty;
                }
            }
        }

        /// <summary>
        /// Refills the description choices from the GetPartNames delegate for the brand, sorted by
        /// the default string ordering; an unset delegate or a null array leaves the list empty,
        /// while the description text can still be typed freely.
        /// </summary>
        private void LoadDescriptionComboOptions(int brandID)
        {
            // BeginUpdate and EndUpdate keep the combo from repainting for each added item.
            cboDescription.BeginUpdate();
            cboDescription.Items.Clear();

            string[] pnns = MultiLevelBomViewerParameters.GetPartNames?.Invoke(brandID);
            if (pnns != null)
            {
                foreach (string item in pnns.OrderBy(x => x))
                {
                    cboDescription.Items.Add(item);
                }
            }

            cboDescription.EndUpdate();
        }

        /// <summary>
        /// Runs a text query through a new SqlServerRetry for the given connection string and fills
        /// a DataSet on the connection ExecuteWithRetry passes to the lambda; the adapter is
        /// disposed after Fill and the command by the using block.
        /// </summary>
        private DataSet GetDataSet(string cmdText, string connectionString)
        {
            SqlServerRetry m_Retry = new SqlServerRetry(connectionString, null);

            return m_Retry.ExecuteWithRetry<DataSet>(conn =>
            {
                SqlDataAdapter sda = null;
                DataSet ds = null;

                using (SqlCommand cmd = new SqlCommand(cmdText, conn))
                {
                    cmd.CommandType = CommandType.Text;
                    sda = new SqlDataAdapter(cmd);
                    ds = new DataSet();
                    sda.Fill(ds);

                    if (sda != null)
                    {
                        sda.Dispose();
                        sda = null;
                    }
                }

                return ds;
            });
        }
    }

}
