/*
 * Edits one client's lockup record in a fixed dialog with three fields: a lockup type from three
 * choices, a cost and an expiration date. The data-access constructor fills the type list first.
 * It then fetches the record for the given client ID, or starts a new one for that ID when none
 * comes back. Save copies the three controls into that record and sends it back through the same
 * data-access object, and the cost box is reformatted or reset each time it loses focus.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.AdministrativeUI
{
	/// <summary>
	/// Summary description for FormClientsLockup.
	/// </summary>
	public class FormClientsLockup : System.Windows.Forms.Form
	{
        #region Controls and VR

        /// <summary>
        /// Variables to handle the F1 keypress in the form
        /// </summary>
        private System.Windows.Forms.HelpProvider hpHelpProvider;
	    /// <summary>
	    /// Help file and topic opened when the user presses F1 or uses the title-bar Help button;
	    /// both constructors wire them the same way.
	    /// </summary>
	    private const String HELP_FILE_NAME = @"CenterPoint.chm";    
        private const String HELP_FILE_TOPIC = @"CenterPoint/Client_Management/Custom_Tab.htm";


        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Data-access object used to read the record on load and to write it on save; only the
        /// four-argument constructor sets it.
        /// </summary>
        private ZALDETIA.IDataAccess.ARemoteDataAccessSQL m_oRDASQL;
	    private ZALDETIA.ApplicationConfiguration.clsApplicationConfiguration m_oAppConfig;
		private System.Drawing.Icon m_pIcon;
		/// <summary>
		/// Record being edited, kept from load to save so the client ID assigned at load travels
		/// with the saved values.
		/// </summary>
		private ZALDETIA.CommonLibrary.ClientsLockup m_oClientLockup;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Label lblExpirationDate;
        private System.Windows.Forms.Label lblCost;
        private System.Windows.Forms.Label lblType;
        private System.Windows.Forms.DateTimePicker dtpExpirationDate;
        private System.Windows.Forms.TextBox txtCost;
        private System.Windows.Forms.ComboBox cmbLockup;
        private System.Windows.Forms.Button btnSave;
        private System.Windows.Forms.Button btnCancel;

		#endregion // Controls and VR

		#region Constructors and DIspose

        /// <summary>
        /// Sets up help only; no data is loaded and no data-access object is stored.
        /// </summary>
        public FormClientsLockup()
        {
            InitializeComponent();
            //Instantiate the help provider
            hpHelpProvider = new HelpProvider();
            //Enable hte Help button
            this.HelpButton = true;
            //Sepcify the name of the help file
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            //Designate the location of the topic on the form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            //Designate the indicator in the hpHelpProvider
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            //show the help button
            hpHelpProvider.SetShowHelp(this, true);


        }

        public FormClientsLockup(ZALDETIA.IDataAccess.ARemoteDataAccessSQL RDASQL,
			clsApplicationConfiguration AppConfig,
			Icon pIcon,
			System.Guid gClientID)
		{
			InitializeComponent();
            //Instantiate the help provider
            hpHelpProvider = new HelpProvider();
            //Enable hte Help button
            this.HelpButton = true;
            //Sepcify the name of the help file
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            //Designate the location of the topic on the form.
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            //Designate the indicator in the hpHelpProvider
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            //show the help button
            hpHelpProvider.SetShowHelp(this, true);

			m_oRDASQL = RDASQL;
			m_oAppConfig = AppConfig;
			m_pIcon = pIcon;
			// Initialize must run first, because it adds the three combo items and
			// LoadClientsLockup then sets SelectedIndex, which would be out of range on an empty
			// list.
			Initialize();
			LoadClientsLockup(gClientID);
		}
		#endregion // Constructors and DIspose
		private void Initialize()
		{
			if (m_pIcon != null)
				this.Icon = m_pIcon;

			// The order of these three items is the mapping to the Lockup enum: indexes 0, 1 and 2
			// are converted to and from the enum by number on load and save, so reordering them
			// changes what gets stored.
			cmbLockup.Items.Clear();
			cmbLockup.Items.Add("None");
			cmbLockup.Items.Add("Installation");
			cmbLockup.Items.Add("Installation and Verification");
			cmbLockup.SelectedIndex = 0;

			txtCost.Text = "0";
			dtpExpirationDate.Value = DateTime.Today;
		}

		private void LoadClientsLockup(Guid gClientID)
		{
			// A null result means no record exists for this client yet.
			m_oClientLockup = m_oRDASQL.GetClientsLockup(gClientID);
			if (m_oClientLockup != null)
			{
				cmbLockup.SelectedIndex = Convert.ToInt32(m_oClientLockup.Lockup);
				// Shown as currency in the current culture, so 12.5 becomes "$12.50" under a US
				// culture; save and txtCost_Leave strip the '$' back off before parsing.
				txtCost.Text = m_oClientLockup.Cost.ToString("c");
				dtpExpirationDate.Value = m_oClientLockup.ExpirationDate;
			}
			else
			{
				// The new record carries only the client ID; the other values come from the
				// controls on save.
				m_oClientLockup = new ZALDETIA.CommonLibrary.ClientsLockup();
				m_oClientLockup.ClientID = gClientID;
				cmbLockup.SelectedIndex = 0;
				txtCost.Text = "$0.00";
				dtpExpirationDate.Value = DateTime.Today;
			}
		}

        private void btnSave_Click(object sender, System.EventArgs e)
        {
            m_oClientLockup.Cost = Convert.ToDouble(txtCost.Text.Trim(new char[] { '$' }));
            // The combo index is cast straight to the enum, matching the item order set in
            // Initialize.
            m_oClientLockup.Lockup = (ZALDETIA.CommonLibrary.Lockup)cmbLockup.SelectedIndex;
            m_oClientLockup.ExpirationDate = dtpExpirationDate.Value;
            // The button's DialogResult of OK closes the dialog once this handler returns.
            m_oRDASQL.SaveClientsLockup(m_oClientLockup);
        }

        private void txtCost_Leave(object sender, System.EventArgs e)
        {
            bool bInvalid = false;

            try
            {
                // Uses the same '$' trimming as save; a negative number or unparsable text is
                // treated as invalid.
                double dCost = Convert.ToDouble(txtCost.Text.Trim(new char[] { '$' }));
                if (dCost >= 0)
                    txtCost.Text = dCost.ToString("c");
                else
                    bInvalid = true;
            }
            catch
            {
                bInvalid = true;
            }

            if (bInvalid)
            {
                // Invalid input is replaced with zero and the box turns red until the user enters
                // it again, when txtCost_Enter resets it to white.
                txtCost.Text = "$0.00";
                txtCost.BackColor = Color.Red;
                ZALDETIABox.Show(AdministrativeUIresources.Strings.PleaseEnterAValidCost, AdministrativeUIresources.Strings.Error);
            }
        }

        private void txtCost_Enter(object sender, System.EventArgs e)
        {
            txtCost.BackColor = Color.White;
        }


        /// <summary>
        /// Disposes the designer-created components before the base form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClientsLockup));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.dtpExpirationDate = new System.Windows.Forms.DateTimePicker();
            this.txtCost = new System.Windows.Forms.TextBox();
            this.cmbLockup = new System.Windows.Forms.ComboBox();
            this.lblExpirationDate = new System.Windows.Forms.Label();
            this.lblCost = new System.Windows.Forms.Label();
            this.lblType = new System.Windows.Forms.Label();
            this.btnSave = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.dtpExpirationDate);
            this.groupBox1.Controls.Add(this.txtCost);
            this.groupBox1.Controls.Add(this.cmbLockup);
            this.groupBox1.Controls.Add(this.lblExpirationDate);
            this.groupBox1.Controls.Add(this.lblCost);
            this.groupBox1.Controls.Add(this.lblType);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // dtpExpirationDate
            // 
            resources.ApplyResources(this.dtpExpirationDate, "dtpExpirationDate");
            this.dtpExpirationDate.Name = "dtpExpirationDate";
            // 
            // txtCost
            // 
            resources.ApplyResources(this.txtCost, "txtCost");
            this.txtCost.Name = "txtCost";
            this.txtCost.Leave += new System.EventHandler(this.txtCost_Leave);
            this.txtCost.Enter += new System.EventHandler(this.txtCost_Enter);
            // 
            // cmbLockup
            // 
            this.cmbLockup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbLockup.FormattingEnabled = true;
            resources.ApplyResources(this.cmbLockup, "cmbLockup");
            this.cmbLockup.Name = "cmbLockup";
            // 
            // lblExpirationDate
            // 
            resources.ApplyResources(this.lblExpirationDate, "lblExpirationDate");
            this.lblExpirationDate.Name = "lblExpirationDate";
            // 
            // lblCost
            // 
            resources.ApplyResources(this.lblCost, "lblCost");
            this.lblCost.Name = "lblCost";
            // 
            // lblType
            // 
            resources.ApplyResources(this.lblType, "lblType");
            this.lblType.Name = "lblType";
            // 
            // btnSave
            // 
            this.btnSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnSave_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // FormClientsLockup
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.groupBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormClientsLockup";
            this.ShowInTaskbar = false;
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
