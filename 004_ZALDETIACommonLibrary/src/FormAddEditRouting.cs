/*
 * Modal dialog that lets the user pick one workstation for a routing from the Workstations table.
 * Both constructors set up help and the title, create one SqlServerRetry used by every query, and
 * call LoadComboboxWorkcenter. The second constructor also stores the workstation being edited
 * first, because the loader checks whether that row still exists. If the row is gone and the user
 * declines to continue, isContinue becomes false and the list stays empty. Save re-reads the
 * selected row, builds newWorkstation from it and hides with DialogResult OK.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CommonLibrary;
using System.Data.SqlClient;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.CommonLibrary
{
	internal class FormAddEditRouting : System.Windows.Forms.Form
	{
        /// <summary>
        /// Ties F1 and the Help button to this form's topic in the .chm file.
        /// </summary>
        HelpProvider hpHelpProvider;

        // Path and file names for our .chm file.
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/Order_Tracking/Add_New_Routing_Form.htm";
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox cmbWorkCenter;
        /// <summary>
        /// Set by btnSave_Click from a fresh read of the selected row; it is left unset if nothing
        /// was selected or the row was not found.
        /// </summary>
        public Workstation newWorkstation;
        /// <summary>
        /// The workstation being edited; the first constructor leaves it null, which skips the
        /// existence check.
        /// </summary>
        public Workstation oldWorkstation;
        /// <summary>
        /// Starts true and is cleared only when the edited workstation is missing and the user
        /// answers anything but Yes; the caller can check it after construction.
        /// </summary>
        public bool isContinue = true;
        /// <summary>
        /// Comma-separated workstation IDs to leave out of the list; they pass through ToIdList
        /// before use.
        /// </summary>
        string unAvailableWorkstation;
        private string s_SchedulerConnString;
        /// <summary>
        /// Created once in the constructor and used by GetDataSet for every query of this form.
        /// </summary>
        private SqlServerRetry m_Retry;

        
		/// <summary>
		/// Used when there is no existing workstation, so the list starts with the first available
		/// one by name.
		/// </summary>
		public FormAddEditRouting(string Mode, string unAvailableWs, string SchedulerConnString)
		{
			// Required designer logic
			InitializeComponent();

            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = FormAddEditRouting.HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, FormAddEditRouting.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            if (Mode == "Edit")
            {
                this.Text = Mode + " Routing";
            }
            else if (Mode == "Add")
            {
                this.Text = Mode + " New Routing";
            }

            unAvailableWorkstation = unAvailableWs;
            s_SchedulerConnString = SchedulerConnString;
            // Must exist before LoadComboboxWorkcenter runs, since every query goes through it.
            m_Retry = new SqlServerRetry(s_SchedulerConnString, null);

            LoadComboboxWorkcenter();
        }
		public FormAddEditRouting(string Mode, string unAvailableWs ,Workstation pworkStation, string SchedulerConnString)
		{
			//
			// Required designer logic
			//
			InitializeComponent();

            hpHelpProvider = new HelpProvider();

            this.HelpButton = true;

            hpHelpProvider.HelpNamespace = FormAddEditRouting.HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, FormAddEditRouting.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            if (Mode == "Edit")
            {
                this.Text = Mode + " Routing";
            }
            else if (Mode == "Add")
            {
                this.Text = Mode + " New Routing";
            }

            unAvailableWorkstation = unAvailableWs;
            s_SchedulerConnString = SchedulerConnString;
            m_Retry = new SqlServerRetry(s_SchedulerConnString, null);

            // Must be assigned before LoadComboboxWorkcenter, which reads it to verify and add the
            // edited workstation.
            oldWorkstation= pworkStation;
            LoadComboboxWorkcenter();
		}
        

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormAddEditRouting));
            this.label1 = new System.Windows.Forms.Label();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.cmbWorkCenter = new System.Windows.Forms.ComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            this.errorProvider1.DataMember = "";
            // 
            // cmbWorkCenter
            // 
            this.cmbWorkCenter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cmbWorkCenter, "cmbWorkCenter");
            this.cmbWorkCenter.Name = "cmbWorkCenter";
            // 
            // FormAddEditRouting
            // 
            this.AcceptButton = this.btnSave;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.Controls.Add(this.cmbWorkCenter);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormAddEditRouting";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion

		private void LoadComboboxWorkcenter()
		{
			string cmdText;
            DataSet ds = null;

			cmbWorkCenter.BeginUpdate();
			cmbWorkCenter.Items.Clear();
            // The items are Workstation objects; these members name the properties to show and to
            // use as the value.
            cmbWorkCenter.DisplayMember = "Name";
            cmbWorkCenter.ValueMember = "ID";

            string tbl = "Workstation";
            tbl = "Workstations";

            // In edit mode the edited workstation is verified and, if its row exists, added first
            // as the passed-in object, so it sits at index 0 and becomes the default selection.
            if (oldWorkstation != null)
            {
                cmdText = "select * from " + tbl + " where ID=" + oldWorkstation.ID.ToString();
                ds = this.GetDataSet(cmdText);
                if (ds != null && ds.Tables != null && ds.Tables.Count > 0
                    && ds.Tables[0].Rows.Count > 0)
                {
                    cmbWorkCenter.Items.Add(oldWorkstation);
                }
                else
                {
                    // The row is missing, so the user decides whether to go on without it; Yes
                    // keeps isContinue true and the list loads without the old entry.
                    var v = ZALDETIABox.Show(string.Format(Strings.WorkCenterRemovedWarning, oldWorkstation.Name),
                        Strings.Warning,
                        MessageBoxButtons.YesNo);
                    if (v != System.Windows.Forms.DialogResult.Yes)
                    {
                        this.isContinue = false;
                    }
                }
            }

            if (this.isContinue)
            {
                // For example, "4, 7,abc" becomes "4,7", which gives a query with where ID not in
                // (4,7) order by Name; an empty or wholly non-numeric list drops the filter.
                if (ToIdList(unAvailableWorkstation) != "")
                {
                    cmdText = "select * from " + tbl + " where ID not in (" + ToIdList(unAvailableWorkstation) + ")" + " order by Name";
                }
                else
                {
                    cmdText = "select * from " + tbl + " order by Name";
                }

                ds = this.GetDataSet(cmdText);
                Workstation ws;
                if (ds != null && ds.Tables != null && ds.Tables.Count > 0)
                {
                    foreach (DataRow dr in ds.Tables[0].Rows)
                    {
                        ws = new Workstation();
                        // ID is parsed from its text; the other columns are copied only when not
                        // DBNull, so null columns keep Workstation's defaults.
                        ws.ID = int.Parse(dr["ID"].ToString());

                        if (dr["Name"] != DBNull.Value)
                        { ws.Name = dr["Name"].ToString(); }

                        if (dr["Description"] != DBNull.Value)
                        { ws.Description = dr["Description"].ToString(); }

                        if (dr["Capacity"] != DBNull.Value)
                        { ws.CapacityUsed = (Double)float.Parse(dr["Capacity"].ToString()); }

                        if (dr["UseAssemblyCount"] != DBNull.Value)
                        { ws.UseAssemblyCount = Convert.ToBoolean(dr["UseAssemblyCount"]); }

                        cmbWorkCenter.Items.Add(ws);
                    }
                }
            }

			cmbWorkCenter.EndUpdate();
			// With no rows, or after a declined warning, nothing is selected and SelectedIndex
			// stays -1.
			if(cmbWorkCenter.Items.Count > 0)
			{
				cmbWorkCenter.SelectedIndex = 0;
			}
		}

        // Keeps only numeric IDs from a comma separated list.
        private static string ToIdList(string ids)
        {
            // Null or empty input returns an empty string; otherwise each piece is trimmed, kept
            // only if it parses as an invariant-culture integer, and written back in invariant
            // form. For example, " 3,x, 12,-4" gives "3,12,-4".
            List<string> result = new List<string>();
            if (string.IsNullOrEmpty(ids))
            {
                return string.Empty;
            }

            foreach (string part in ids.Split(','))
            {
                int id;
                if (int.TryParse(part.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out id))
                {
                    result.Add(id.ToString(CultureInfo.InvariantCulture));
                }
            }

            return string.Join(",", result);
        }

        /// <summary>
        /// Runs the text query on the form's shared SqlServerRetry and fills a DataSet on the
        /// connection ExecuteWithRetry passes in; the adapter is disposed after Fill and the
        /// command by the using block.
        /// </summary>
        private DataSet GetDataSet(string cmdText)
        {
            return m_Retry.ExecuteWithRetry(conn =>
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
				
		private void btnSave_Click(object sender, System.EventArgs e)
		{
			// OK is set before the lookup, so the dialog reports OK even when no row is found and
			// newWorkstation is left as it was; the caller has to check newWorkstation.
			this.DialogResult = System.Windows.Forms.DialogResult.OK;
            string tbl = "Workstations";
            DataRow drMachine = null;
            DataSet dsMachineAPS = null;

            //check machine group
            if (cmbWorkCenter.SelectedIndex > -1)
            {
                // The selected row is re-read by ID instead of using the combo object, so
                // newWorkstation carries the current database values.
                dsMachineAPS = GetDataSet("select * from " + tbl + " where ID=" + ((Workstation)this.cmbWorkCenter.Items[cmbWorkCenter.SelectedIndex]).ID.ToString());
            }
            if (dsMachineAPS != null && dsMachineAPS.Tables != null 
                && dsMachineAPS.Tables.Count > 0 && dsMachineAPS.Tables[0].Rows != null 
                && dsMachineAPS.Tables[0].Rows.Count > 0)
            {
                drMachine = dsMachineAPS.Tables[0].Rows[0];
            }

            if (drMachine != null)
            {
                newWorkstation = new Workstation();
                newWorkstation.ID = int.Parse(drMachine["ID"].ToString());
                if (drMachine["Name"] != DBNull.Value)
                { newWorkstation.Name = drMachine["Name"].ToString(); }

                if (drMachine["Description"] != DBNull.Value)
                { newWorkstation.Description = drMachine["Description"].ToString(); }

                if (drMachine["Capacity"] != DBNull.Value)
                { newWorkstation.CapacityUsed = (Double)float.Parse(drMachine["Capacity"].ToString()); }

                if (drMachine["UseAssemblyCount"] != DBNull.Value)
                { newWorkstation.UseAssemblyCount = Convert.ToBoolean(drMachine["UseAssemblyCount"]); }
            }
			// Hiding hands control back to the caller, which reads newWorkstation.
			this.Hide();
		}
	}
}
