/*
 * Dialog that collects the properties of one multilevel BOM assembly, either blank for a new one
 * or prefilled from a passed-in BOM, and hands the result back through the public newBOM field.
 * The constructor fills the route-code and name lists, then copies the BOM's values into the
 * controls. The save handler validates, builds a new MultilevelBom from the controls and, when a
 * route is chosen, queries the scheduler database for that route's workstations and attaches them
 * as its routing. Database reads go through GetDataSet, which returns null instead of throwing, so
 * a missing or failing scheduler connection leaves the route list with only its placeholder entry.
 */
#pragma warning disable 1591

using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.UI;
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.CommonLibrary
{
    class FormAddEditAssembly : System.Windows.Forms.Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Add_New_Assembly_Form.htm";
        private Label label1;
        private Label label3;
        private Label label4;
        private Label label5;
        private Label label6;
        private Label label7;
        private Button btnSave;
        private TextBox txtPartNumber;
        private TextBox txtWarehouse;
        private TextBox txtDescription;
        private ComboBox cmbAssemblyType;
        private CheckBox chkPurchased;
        private CheckBox chkSpecialOrder;
        private CheckBox chkRush;
        private Button btnCancel;
        private System.ComponentModel.IContainer components;
        private ErrorProvider errorProvider1;
        private ComboBox cboRouteCode;
        private string m_sSchedulerConnString;
        /// <summary>
        /// Workstations belonging to the chosen route. GetSelectedWorkcenter refills it on a save
        /// that picks a route, and the save handler copies it into newBOM.Routing.
        /// </summary>
        private ArrayList m_alSelectedWCs = new ArrayList();

        public ArrayList SelectedWC {
            get { return m_alSelectedWCs; }
        }
        /// <summary>
        /// Set only by a successful save, so it stays null when the dialog is cancelled before any
        /// save.
        /// </summary>
        public MultilevelBom newBOM;
        /// <summary>
        /// Becomes true only when a save picks a real route (index above 0), and nothing on this
        /// instance sets it back to false.
        /// </summary>
        public bool isEditRouting = false;
        private ComboBox cboName;

        public FormAddEditAssembly(FormAddEditAssemblyParameters parameters)
        {
            InitializeComponent();
            
             hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = FormAddEditAssembly.HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, FormAddEditAssembly.HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            // Mode is compared case-sensitively, and any value other than "Edit" or "Add" keeps
            // the title from the form's resources.
            if (parameters.Mode == "Edit")
            {
                this.Text = Strings.EditAssembly;
            }
            else if (parameters.Mode == "Add")
            {
                this.Text = Strings.AddNewAssembly;
            }

            m_sSchedulerConnString = parameters.SchedulerConnString;
            // Without a scheduler connection there are no route codes to offer. The route row is
            // hidden, everything below it moves up 25 pixels, and the form shrinks by the same
            // amount so no gap is left.
            if (string.IsNullOrEmpty(parameters.SchedulerConnString))
            {
                this.cboRouteCode.Visible = false;
                this.label7.Visible = false;        // field RouteCode
                this.chkPurchased.Top = this.chkPurchased.Top - 25;
                this.chkRush.Top = this.chkRush.Top - 25;
                this.chkSpecialOrder.Top = this.chkSpecialOrder.Top - 25;
                this.btnCancel.Top = this.btnCancel.Top - 25;
                this.btnSave.Top = this.btnSave.Top - 25;
                this.Height = this.Height - 25;
            }

            // The assembly-type list holds the enum values in Enum.GetValues order. Both this
            // constructor and the save handler convert between index and value by a plain cast,
            // which matches only while the values run 0, 1, 2 and so on.
            this.cmbAssemblyType.DataSource = Enum.GetValues(typeof(BomAssemblyTypes));
            this.label1.Text = Strings.Name;
            this.label3.Text = Strings.AssemblyType;
            this.label4.Text = Strings.PartNumber;
            this.label5.Text = Strings.WarehouseLocation;
            this.label6.Text = Strings.Description;
            this.label7.Text = Strings.RouteCode;
            this.chkPurchased.Text = Strings.Purchased;
            this.chkSpecialOrder.Text = Strings.SpecialOrder;
            this.chkRush.Text = Strings.Rush;
            this.btnSave.Text = Strings.SaveButton;
            this.btnCancel.Text = Strings.CancelButton;

            // Must run before the BOM is copied in, because the route selection below searches the
            // items this adds.
            LoadComboRouteCode();

            if (parameters.BOM != null)
            {
                cboName.Text = parameters.BOM.Name;
                txtDescription.Text = parameters.BOM.Description;
                txtPartNumber.Text = parameters.BOM.PartNumber;
                txtWarehouse.Text = parameters.BOM.WarehouseLocation;
                cmbAssemblyType.SelectedIndex = (int)parameters.BOM.BomAssemblyType;
                chkPurchased.Checked = parameters.BOM.Purchased;
                chkRush.Checked = parameters.BOM.Rush;
                chkSpecialOrder.Checked = parameters.BOM.SpecialOrder;
                if (parameters.BOM.RouteCode.ToLower() != "undefined" || parameters.BOM.RouteCode.Trim() != "")
                {
                    // Starts at 1 to skip the placeholder and matches ignoring case. If no code
                    // matches, the placeholder selected by LoadComboRouteCode stays selected.
                    for (int i = 1; i < cboRouteCode.Items.Count; i++)
                    {
                        if (cboRouteCode.Items[i].ToString().ToLower() == parameters.BOM.RouteCode.ToLower())
                        {
                            cboRouteCode.SelectedIndex = i;
                            break;
                        }
                    }
                }
                else
                {
                    cboRouteCode.SelectedIndex = 0;
                }
            }
            else
            {
                cboName.Text = "";
                txtDescription.Text = "";
                txtPartNumber.Text = "";
                txtWarehouse.Text = "";
                chkPurchased.Checked = false;
                chkRush.Checked = false;
                chkSpecialOrder.Checked = false;
                cboRouteCode.SelectedIndex = 0;
            }

            LoadNameComboOptions(parameters.PkBrandID);
        }

        private void LoadNameComboOptions(int brandID)
        {
            cboName.BeginUpdate();
            cboName.Items.Clear();

            // GetAssemblyNames is an optional static delegate. When it is unset or returns null,
            // the combo gets no suggestions, and the user can still type a name because the combo
            // is not a drop-down list.
            string[] assemblyNames = MultiLevelBomViewerParameters.GetAssemblyNames?.Invoke(brandID);
            if (assemblyNames != null)
            {
                foreach(string name in assemblyNames.OrderBy(x => x))
                {
                    cboName.Items.Add(name);
                }
            }
            cboName.EndUpdate();
        }

        private void LoadComboRouteCode()
        {
            cboRouteCode.BeginUpdate();
            cboRouteCode.Items.Clear();
            DataSet ds = null;
            // GetDataSet returns null for an empty connection string or any query failure, which
            // leaves only the placeholder.
            ds = this.GetDataSet("select distinct RouteCode from Routes order by RouteCode", m_sSchedulerConnString);
            // Index 0 always holds this placeholder. The constructor and btnSave_Click treat index
            // 0 as no route, and a save stores it as "Undefined".
            cboRouteCode.Items.Add("- Undefined -");
            if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    cboRouteCode.Items.Add(row["RouteCode"].ToString());
                }
            }
            cboRouteCode.SelectedIndex = 0;
            cboRouteCode.EndUpdate();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Only the name is required. The error icon from an earlier attempt is cleared first, so a
        /// corrected field no longer shows it.
        /// </summary>
        private bool ValidateForm()
        {
            bool valid = true;
            this.ResetErrorProvider();

            if (this.cboName.Text.Trim() == "")
            {
                errorProvider1.SetError(this.cboName, "Name must be filled");
                valid = false;
            }

            return valid;
        }

        private void ResetErrorProvider()
        {

            errorProvider1.SetError(this.cboName, String.Empty);

        }

        private bool IsNumber(char pChr, string pTxt)
        {
            if (pChr == 8)
                return false;
            else
                if ((pChr < 48) || (pChr > 57))
                    if ((pChr == 46) && (pTxt.IndexOf(".", 0) == -1))
                        return false;
                    else
                        return true;
                else
                    return false;
        }

        /// <summary>
        /// Returns before clearing m_alSelectedWCs when there is no connection, so the list keeps
        /// whatever an earlier call left in it.
        /// </summary>
        private void GetSelectedWorkcenter()
        {
            if (m_sSchedulerConnString == null || m_sSchedulerConnString.Length == 0)
                return;

            DataSet ds = null;
            // The route code is passed as a SQL parameter rather than spliced into the query text.
            ds = this.GetDataSet("SELECT W.*, D.Name AS Dept FROM Routes R INNER JOIN Workstations W ON R.WorkcenterID = W.ID LEFT OUTER JOIN Departments D ON D.DepartmentID = W.DeptID WHERE R.RouteCode=@RouteCode", m_sSchedulerConnString,
                new[] { new SqlParameter("@RouteCode", cboRouteCode.Items[cboRouteCode.SelectedIndex].ToString()) });

            // Cleared after the query, so a failed query (null result) leaves the list empty
            // rather than holding the previous route's workstations.
            m_alSelectedWCs.Clear();

            if (ds != null && ds.Tables.Count > 0 && ds.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    Workstation newWC = new Workstation();
                    // ID is read through its string form and must parse as an int. The other
                    // columns are optional and keep the Workstation defaults when they are DBNull.
                    newWC.ID = (int.Parse(row["ID"].ToString()));
                    if (row["Name"] != DBNull.Value)
                        newWC.Name = row["Name"].ToString();
                    if (row["Description"] != DBNull.Value)
                        newWC.Description = row["Description"].ToString();
                    if (row["Capacity"] != DBNull.Value)
                        newWC.CapacityUsed = (double)float.Parse(row["Capacity"].ToString());
                    if (row["UseAssemblyCount"] != DBNull.Value)
                        newWC.UseAssemblyCount = (bool)Convert.ToBoolean(row["UseAssemblyCount"]);
                    if (row["Dept"] != DBNull.Value)
                        newWC.Dept = row["Dept"].ToString();
                    this.m_alSelectedWCs.Add(newWC);
                }
            }
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditAssembly));
            this.label1 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.txtPartNumber = new System.Windows.Forms.TextBox();
            this.txtWarehouse = new System.Windows.Forms.TextBox();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.cmbAssemblyType = new System.Windows.Forms.ComboBox();
            this.chkPurchased = new System.Windows.Forms.CheckBox();
            this.chkSpecialOrder = new System.Windows.Forms.CheckBox();
            this.chkRush = new System.Windows.Forms.CheckBox();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.cboRouteCode = new System.Windows.Forms.ComboBox();
            this.cboName = new System.Windows.Forms.ComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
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
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // txtPartNumber
            // 
            resources.ApplyResources(this.txtPartNumber, "txtPartNumber");
            this.txtPartNumber.Name = "txtPartNumber";
            // 
            // txtWarehouse
            // 
            resources.ApplyResources(this.txtWarehouse, "txtWarehouse");
            this.txtWarehouse.Name = "txtWarehouse";
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            // 
            // cmbAssemblyType
            // 
            resources.ApplyResources(this.cmbAssemblyType, "cmbAssemblyType");
            this.cmbAssemblyType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbAssemblyType.Name = "cmbAssemblyType";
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
            // chkRush
            // 
            resources.ApplyResources(this.chkRush, "chkRush");
            this.chkRush.Name = "chkRush";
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
            // 
            // cboRouteCode
            // 
            resources.ApplyResources(this.cboRouteCode, "cboRouteCode");
            this.cboRouteCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboRouteCode.Name = "cboRouteCode";
            // 
            // cboName
            // 
            this.cboName.FormattingEnabled = true;
            resources.ApplyResources(this.cboName, "cboName");
            this.cboName.Name = "cboName";
            // 
            // FormAddEditAssembly
            // 
            this.AcceptButton = this.btnSave;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.cboName);
            this.Controls.Add(this.cboRouteCode);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.chkRush);
            this.Controls.Add(this.chkSpecialOrder);
            this.Controls.Add(this.chkPurchased);
            this.Controls.Add(this.cmbAssemblyType);
            this.Controls.Add(this.txtDescription);
            this.Controls.Add(this.txtWarehouse);
            this.Controls.Add(this.txtPartNumber);
            this.Controls.Add(this.label7);
            this.Controls.Add(this.label6);
            this.Controls.Add(this.label5);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddEditAssembly";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
        
        private void btnSave_Click(object sender, System.EventArgs e)
        {
            if (this.ValidateForm())
            {
                // A fresh object is built on every save, so anything on the passed-in BOM that the
                // form does not show is not carried over, and Value is always reset to 1.
                newBOM = new MultilevelBom();
                newBOM.Name = cboName.Text.Trim();
                newBOM.Value = 1f;
                newBOM.BomAssemblyType = (BomAssemblyTypes)cmbAssemblyType.SelectedIndex;
                newBOM.PartNumber = txtPartNumber.Text.Trim();
                newBOM.WarehouseLocation = txtWarehouse.Text.Trim();
                newBOM.Description = this.txtDescription.Text.Trim();
                // The placeholder at index 0 is stored as the literal "Undefined", and any other
                // choice stores the route code text.
                if (cboRouteCode.SelectedIndex != 0)
                    newBOM.RouteCode = this.cboRouteCode.Text.Trim();
                else
                    newBOM.RouteCode = "Undefined";
                newBOM.Purchased = chkPurchased.Checked;
                newBOM.SpecialOrder = chkSpecialOrder.Checked;
                newBOM.Rush = chkRush.Checked;

                // Routing is rebuilt only when a real route is chosen. With the placeholder
                // selected, it keeps whatever the new MultilevelBom starts with.
                if (this.cboRouteCode.SelectedIndex > 0)
                {
                    isEditRouting = true;

                    GetSelectedWorkcenter();
                    newBOM.Routing.Clear();
                    newBOM.Routing.AddRange(m_alSelectedWCs);
                }

                DialogResult = DialogResult.OK;
                // Setting DialogResult ends a modal ShowDialog. Hiding instead of closing leaves
                // newBOM, SelectedWC and isEditRouting readable by the caller.
                this.Hide();
            }
        }

        /// <summary>
        /// Runs one text query through the retry wrapper and returns its result set. It returns
        /// null when the connection string is empty or when any exception escapes the retries.
        /// </summary>
        private DataSet GetDataSet(string cmdText, string connectionString, SqlParameter[] parameters = null)
        {
            if (string.IsNullOrEmpty(connectionString)) return null;
            try
            {
                SqlServerRetry retry = new SqlServerRetry(connectionString, null);

                return retry.ExecuteWithRetry(conn =>
                {
                    SqlDataAdapter adapter = null;
                    DataSet ds = null;

                    using (SqlCommand command = new SqlCommand(cmdText, conn))
                    {
                        command.CommandType = CommandType.Text;
                        if (parameters != null)
                        {
                            foreach (SqlParameter parameter in parameters)
                                command.Parameters.Add((SqlParameter)((ICloneable)parameter).Clone());
                        }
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
            catch
            {
                return null;
            }
        }
    }

    /// <summary>
    /// Inputs for the assembly dialog. Mode picks the title ("Edit" or "Add"), an empty
    /// SchedulerConnString hides routing, PkBrandID is passed to the name-suggestion delegate, and
    /// a null BOM starts the form blank.
    /// </summary>
    internal class FormAddEditAssemblyParameters
    {
        public string Mode { get; set; }
        public string SchedulerConnString { get; set; }
        public int PkBrandID { get; set; }
        public MultilevelBom BOM { get; set; }
    }
}
#pragma warning restore 1591
