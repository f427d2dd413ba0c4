/*
 * Dialog that edits a single BOM instruction (a name, a text value and an instruction type) for
 * either an assembly or a part, and returns it through the public newInstructions field. The mode
 * passed in fixes the title, the maximum typed length of the value (2500 characters for
 * assemblies, 1000 for parts) and which static delegate supplies the name suggestions. Saving
 * requires both a name and a value, then builds a new MultilevelBomInstruction and closes with
 * DialogResult.OK.
 */
#pragma warning disable 1591

using System;
using System.Linq;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Drawing;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary
{
    class FormAddEditInstruction : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Add_New_Assembly_Instruction_Form.htm";
        private Label label1;
        private Label label2;
        private Label label3;
        private TextBox txtValue;
        private ComboBox cmbType;
        private Button btnSave;
        private Button btnCancel;
        private const int MAX_VALUE_FOR_ASSEMBLY = 2500;
        private const int MAX_VALUE_FOR_PART = 1000;
        /// <summary>
        /// Null until a successful save, so a cancelled dialog leaves it unset.
        /// </summary>
        public MultilevelBomInstruction newInstructions;
        private ErrorProvider errorProvider1;
        private ComboBox cboName;
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Kept after the constructor because LoadNameComboOptions chooses its name source from it.
        /// </summary>
        private FormAddEditInstructionMode m_eMode;

        public FormAddEditInstruction(FormAddEditInstructionParameters parameters)
        {
            InitializeComponent();
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormAddEditInstruction.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormAddEditInstruction.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_eMode = parameters.Mode;
            switch(m_eMode)
            {
                case FormAddEditInstructionMode.AddAssemblyInstruction:
                    this.Text = "Add New Assembly Instruction";
                    break;
                case FormAddEditInstructionMode.AddPartInstruction:
                     this.Text = "Add New Part Instruction";
                    break;
                case FormAddEditInstructionMode.EditAssemblyInstruction:
                     this.Text = "Edit Assembly Instruction";
                    break;
                case FormAddEditInstructionMode.EditPartInstruction:
                     this.Text = "Edit Part Instruction";
                    break;
            }

            // MaxLength limits only typing and pasting into the box. Text assigned from an
            // existing instruction below is not cut to this length.
            if (m_eMode == FormAddEditInstructionMode.AddAssemblyInstruction
                || m_eMode == FormAddEditInstructionMode.EditAssemblyInstruction)
            {
                this.txtValue.MaxLength = MAX_VALUE_FOR_ASSEMBLY;
            }
            else if (m_eMode == FormAddEditInstructionMode.AddPartInstruction 
                || m_eMode == FormAddEditInstructionMode.EditPartInstruction)
            {
                this.txtValue.MaxLength = MAX_VALUE_FOR_PART;
            }

            // As in the assembly dialog, index and enum value are converted by a direct cast in
            // both directions. This relies on InstructionTypes running 0, 1, 2 in Enum.GetValues
            // order.
            this.cmbType.DataSource = Enum.GetValues(typeof(InstructionTypes));

            if (parameters.Instruction != null)
            {
                cboName.Text = parameters.Instruction.Name;
                txtValue.Text = parameters.Instruction.Value;
                cmbType.SelectedIndex = (int)parameters.Instruction.InstructionType;
            }
            else
            {
                cboName.Text = "";
                txtValue.Text = "";
            }

            LoadNameComboOptions(parameters.PkBrandID);
            // Clears any error icons so the form opens without markers.
            ResetErrorProvider();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditInstruction));
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.txtValue = new System.Windows.Forms.TextBox();
            this.cmbType = new System.Windows.Forms.ComboBox();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.cboName = new System.Windows.Forms.ComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // txtValue
            // 
            resources.ApplyResources(this.txtValue, "txtValue");
            this.txtValue.Name = "txtValue";
            // 
            // cmbType
            // 
            resources.ApplyResources(this.cmbType, "cmbType");
            this.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbType.Name = "cmbType";
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Name = "btnCancel";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            this.errorProvider1.DataMember = "";
            // 
            // cboName
            // 
            resources.ApplyResources(this.cboName, "cboName");
            this.cboName.FormattingEnabled = true;
            this.cboName.Name = "cboName";
            // 
            // FormAddEditInstruction
            // 
            this.AcceptButton = this.btnSave;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.cboName);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.cmbType);
            this.Controls.Add(this.txtValue);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddEditInstruction";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.FormAddEditInstruction_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        
        private void btnSave_Click(object sender, System.EventArgs e)
        {
            if (ValidateForm())
            {
                // Name and value are trimmed, and the type comes from the combo index by cast.
                newInstructions = new MultilevelBomInstruction(cboName.Text.Trim(), txtValue.Text.Trim(), (InstructionTypes)cmbType.SelectedIndex);
                DialogResult = DialogResult.OK;
                // The form is closed rather than hidden, and newInstructions remains readable on
                // the form object afterwards.
                Close();
            }
        }

        /// <summary>
        /// Both name and value must be non-blank after trimming. Each failing field gets its own
        /// error icon, so all problems show at once.
        /// </summary>
        private bool ValidateForm()
        {
            bool valid = true;
            this.ResetErrorProvider();

            if (cboName.Text.Trim() == "")
            {
                errorProvider1.SetError(this.cboName, "Name must be filled");
                valid = false;
            }

            if (this.txtValue.Text.Trim() == "")
            {
                errorProvider1.SetError(this.txtValue, "Value must be filled");
                valid = false;
            }

            return valid;

        }

        private void ResetErrorProvider()
        {
            errorProvider1.SetError(this.cboName, String.Empty);
            errorProvider1.SetError(this.txtValue, String.Empty);
            errorProvider1.SetError(this.cmbType, String.Empty);
        }

        private void FormAddEditInstruction_Load(object sender, System.EventArgs e)
        {
        }

        private void LoadNameComboOptions(int brandID)
        {
            cboName.BeginUpdate();
            cboName.Items.Clear();

            string[] instructionNames = null;
            // Assembly modes and part modes draw names from different delegates. An unset delegate
            // or a null result leaves the list empty.
            if (m_eMode == FormAddEditInstructionMode.AddAssemblyInstruction
                || m_eMode == FormAddEditInstructionMode.EditAssemblyInstruction)
            {
                instructionNames = MultiLevelBomViewerParameters.GetAssemblyInstructionNames?.Invoke(brandID);
            }
            else if (m_eMode == FormAddEditInstructionMode.AddPartInstruction
                || m_eMode == FormAddEditInstructionMode.EditPartInstruction)
            {
                instructionNames = MultiLevelBomViewerParameters.GetPartInstructionNames?.Invoke(brandID);
            }

            if (instructionNames != null)
            {
                foreach (string name in instructionNames.OrderBy(x => x))
                {
                    cboName.Items.Add(name);
                }
            }

            cboName.EndUpdate();
        }

        /// <summary>
        /// Unlike the assembly dialog's version, this has no empty-connection check, no parameters
        /// and no catch. Any failure that survives the retries reaches the caller as an exception.
        /// </summary>
        private DataSet GetDataSet(string cmdText, string connectionString)
        {
            SqlServerRetry retry = new SqlServerRetry(connectionString, null);

            return retry.ExecuteWithRetry(conn =>
            {
                SqlDataAdapter adapter = null;
                DataSet ds = null;

                using (SqlCommand command = new SqlCommand(cmdText, conn))
                {
                    command.CommandType = CommandType.Text;
                    adapter = new SqlDataAdapter(command);
                    ds = new DataSet();
                    adapter.Fill(ds);
                    if (adapter != null)
                    {
                        adapter.Dispose();
                        adapter = null;
                    }
                }

                return ds;
            });
        }
    }

    /// <summary>
    /// Inputs for the instruction dialog. Mode sets the title, length limit and name source, and a
    /// null Instruction opens the form blank.
    /// </summary>
    internal class FormAddEditInstructionParameters
    {
        public FormAddEditInstructionMode Mode { get; set; }
        public MultilevelBomInstruction Instruction { get; set; }
        public int PkBrandID { get; set; }
    }
}
#pragma warning restore 1591
