/*
 * A WinForms login panel that collects a user name and password, checks that both are filled in,
 * keeps them in fields and raises Login so the host can authenticate. Cancel, ForgotPassword and
 * NeedAUsername are relayed from their own button and link clicks. The option properties read and
 * write the checkboxes directly, while AcceptAction and CancelAction hand the OK and Cancel
 * buttons to the hosting form for Enter and Escape handling. The Load handler fills the user-name
 * autocomplete list and applies ShowForgotPasswordLink, so that property must be set before the
 * control loads to have any effect.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.Authenticate
{
	/// <summary>
	/// Summary description for AuthControl.
	/// </summary>
	public class AuthControl : System.Windows.Forms.UserControl, IAuthControl
	{
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.TextBox txtPassword;
		private System.Windows.Forms.TextBox txtUserName;
		public System.Windows.Forms.Button btnOK;
		public System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Panel pnlTopTextBoxes;
        private System.Windows.Forms.Panel pnlForgotYourPasswordLink;
        private System.Windows.Forms.CheckBox chkLocal;
        private System.Windows.Forms.LinkLabel lnkForgotPassword;
        private System.Windows.Forms.CheckBox chkUseRemotingServer;
        
        /// <summary>
        /// Backing value for EnableCancel; the constructor sets it without touching btnCancel, so
        /// the two only stay in step through the EnableCancel setter.
        /// </summary>
        private bool enableCancel;

        /// <summary>
        /// Read only in AuthControl_Load, so changing it after the control has loaded does not
        /// change the link's visibility.
        /// </summary>
        private bool m_bShowForgotPasswordLink;

        /// <summary>
        /// Show the "Forgot your password" link. On by default
        /// </summary>
        public bool ShowForgotPasswordLink
        {
            get { return m_bShowForgotPasswordLink; }
            set { m_bShowForgotPasswordLink = value; }
        }

        /// <summary>
        /// Informs the hosting windows form what object processes 
        /// the accept key; usually Enter
        /// </summary>
        public IButtonControl AcceptAction
        {
            // A hosting form can assign this as its AcceptButton so that Enter runs btnOK_Click.
            get { return btnOK; }
        }

        /// <summary>
        /// Informs the hosting windows form what object processes the cancel action
        /// </summary>
        public IButtonControl CancelAction
        {
            get { return btnCancel; }
        }

        private System.Windows.Forms.Panel pnlNeedAUsernameLink;
        private System.Windows.Forms.LinkLabel lnkNeedAUsername;

        /// <summary>
        /// Clicked when the user requires a username to log on.
        /// </summary>
        public event System.EventHandler NeedAUsername;

        /// <summary>
        /// Clicked if the user has forgotten his password
        /// </summary>
        public event System.EventHandler ForgotPassword;

        /// <summary>
        /// Interface requirement. Needed by Authenticate class, since it has no
        /// way of getting the salt otherwise
        /// </summary>
        public byte[] Salt { get; set; }

        /// <summary>
        /// Plain storage; this class neither sets nor reads Salt or HashedPassword itself.
        /// </summary>
        public byte[] HashedPassword { get; set; }

        /// <summary>
        /// These are what Login handlers read through UserName and Password; they change only on an
        /// accepted OK click or through the setters, not as the user types.
        /// </summary>
        private string userName = "";
        private string password = "";

        private System.Windows.Forms.Panel pnlButtons;
        private System.Windows.Forms.PictureBox pictureBox1;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        private System.Windows.Forms.Panel pnlOptions;

        public AuthControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
            // Set after InitializeComponent so the later Load handler sees true unless the host
            // clears it first.
            ShowForgotPasswordLink = true;
            enableCancel = true;
            btnOK.Focus();
        }

        /// <summary>
        /// Clicked if the person logs on.
        /// </summary>
        public event System.EventHandler Login;

        /// <summary>
        /// Clicked if they hit cancel.
        /// </summary>
        public event System.EventHandler Cancel;

        #region UserControl overrides

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#endregion

        #region properties

		public string UserName
        {
            get { return userName; }
            // Writes both the field and the text box so a prefilled name is shown; later user
            // edits reach the field only when OK is accepted.
            set { userName = value; txtUserName.Text = userName; }
        }

        /// <summary>
        /// This sets the client to use the remoting server; False by default
        /// </summary>
        public bool UseRemotingServer
        {
            get { return chkUseRemotingServer.Checked; }
            set { chkUseRemotingServer.Checked = value; }
        }

        /// <summary>
        /// Show the User Remoting Server checkbox ?
        /// </summary>
        public void ShowUseRemotingServer(bool Status)
        {
            chkUseRemotingServer.Visible = Status;
        }

        /// <summary>
        /// This sets the data in the local data connection checkbox; False by default
        /// </summary>
        public bool LocalMode
        {
            get { return chkLocal.Checked; }
            set { chkLocal.Checked = value; }
        }

        /// <summary>
        /// Hide the local mode checkbox
        /// </summary>
        public void DisableLocalMode()
        {
            chkLocal.Visible = false;
        }

        /// <summary>
        /// Hide the vendor logo
        /// </summary>
        public void HideFENMEROLogo()
        {
            pictureBox1.Visible = false;
        }

        public string Password
		{
			get{return password;}
			// Same pattern as UserName: a preset password appears in the box, and typed changes
			// are copied back only in btnOK_Click.
			set{password = value;txtPassword.Text = password;}
		}

		public bool EnableCancel
		{
			get{return enableCancel;}
			// Keeps btnCancel.Enabled equal to the stored flag.
			set{enableCancel = value; 
                if(enableCancel)btnCancel.Enabled = true;
				else btnCancel.Enabled = false;}
		}
		#endregion

		#region control events
		/// <summary>
		/// evaluates user input, passes the info to the calling form
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnOK_Click(object sender, System.EventArgs e)
		{
            // Both boxes must be non-empty. For example, a user name of "bob" with an empty
            // password shows the message, leaves the stored fields unchanged and raises no Login.
            if (txtUserName.Text.Length > 0 && txtPassword.Text.Length > 0)
            {
                // The stored user name is the output of the SQLHelper call rather than the raw
                // text, while the password is kept exactly as typed.
                userName = SQLHelper.MakeSQLStatementSafeNoQuotes(txtUserName.Text);
                password = txtPassword.Text;
                EventArgs ee = new EventArgs();
                // With no subscribers the values are still stored, but nothing else happens.
                if (Login != null) { Login(this, ee); }
            }
            else
            {
                MessageBox.Show(this, AuthControlResources.Strings.UsernameAndPasswordRequired);
            }
                
		}

		#endregion

		#region Control construction
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AuthControl));
            this.txtUserName = new System.Windows.Forms.TextBox();
            this.txtPassword = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.pnlTopTextBoxes = new System.Windows.Forms.Panel();
            this.pnlForgotYourPasswordLink = new System.Windows.Forms.Panel();
            this.pnlOptions = new System.Windows.Forms.Panel();
            this.chkUseRemotingServer = new System.Windows.Forms.CheckBox();
            this.chkLocal = new System.Windows.Forms.CheckBox();
            this.lnkForgotPassword = new System.Windows.Forms.LinkLabel();
            this.pnlNeedAUsernameLink = new System.Windows.Forms.Panel();
            this.lnkNeedAUsername = new System.Windows.Forms.LinkLabel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.pnlTopTextBoxes.SuspendLayout();
            this.pnlForgotYourPasswordLink.SuspendLayout();
            this.pnlOptions.SuspendLayout();
            this.pnlNeedAUsernameLink.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // txtUserName
            // 
            resources.ApplyResources(this.txtUserName, "txtUserName");
            this.txtUserName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend;
            this.txtUserName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource;
            this.txtUserName.Name = "txtUserName";
            this.txtUserName.Enter += new System.EventHandler(this.txtUserName_Enter);
            // 
            // txtPassword
            // 
            resources.ApplyResources(this.txtPassword, "txtPassword");
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.Enter += new System.EventHandler(this.txtPassword_Enter);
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
            // pnlTopTextBoxes
            // 
            this.pnlTopTextBoxes.Controls.Add(this.label1);
            this.pnlTopTextBoxes.Controls.Add(this.txtUserName);
            this.pnlTopTextBoxes.Controls.Add(this.label2);
            this.pnlTopTextBoxes.Controls.Add(this.txtPassword);
            resources.ApplyResources(this.pnlTopTextBoxes, "pnlTopTextBoxes");
            this.pnlTopTextBoxes.Name = "pnlTopTextBoxes";
            // 
            // pnlForgotYourPasswordLink
            // 
            this.pnlForgotYourPasswordLink.Controls.Add(this.pnlOptions);
            this.pnlForgotYourPasswordLink.Controls.Add(this.lnkForgotPassword);
            resources.ApplyResources(this.pnlForgotYourPasswordLink, "pnlForgotYourPasswordLink");
            this.pnlForgotYourPasswordLink.Name = "pnlForgotYourPasswordLink";
            // 
            // pnlOptions
            // 
            resources.ApplyResources(this.pnlOptions, "pnlOptions");
            this.pnlOptions.Controls.Add(this.chkUseRemotingServer);
            this.pnlOptions.Controls.Add(this.chkLocal);
            this.pnlOptions.Name = "pnlOptions";
            // 
            // chkUseRemotingServer
            // 
            resources.ApplyResources(this.chkUseRemotingServer, "chkUseRemotingServer");
            this.chkUseRemotingServer.Name = "chkUseRemotingServer";
            // 
            // chkLocal
            // 
            resources.ApplyResources(this.chkLocal, "chkLocal");
            this.chkLocal.Name = "chkLocal";
            // 
            // lnkForgotPassword
            // 
            resources.ApplyResources(this.lnkForgotPassword, "lnkForgotPassword");
            this.lnkForgotPassword.Name = "lnkForgotPassword";
            this.lnkForgotPassword.TabStop = true;
            this.lnkForgotPassword.Click += new System.EventHandler(this.lnkForgotPassword_Click);
            // 
            // pnlNeedAUsernameLink
            // 
            resources.ApplyResources(this.pnlNeedAUsernameLink, "pnlNeedAUsernameLink");
            this.pnlNeedAUsernameLink.Controls.Add(this.lnkNeedAUsername);
            this.pnlNeedAUsernameLink.Name = "pnlNeedAUsernameLink";
            // 
            // lnkNeedAUsername
            // 
            resources.ApplyResources(this.lnkNeedAUsername, "lnkNeedAUsername");
            this.lnkNeedAUsername.Name = "lnkNeedAUsername";
            this.lnkNeedAUsername.TabStop = true;
            this.lnkNeedAUsername.Click += new System.EventHandler(this.lnkNeedAUsername_Click);
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.pictureBox1);
            this.pnlButtons.Controls.Add(this.btnOK);
            this.pnlButtons.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Cursor = System.Windows.Forms.Cursors.Hand;
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            this.pictureBox1.Click += new System.EventHandler(this.logo_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // AuthControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.pnlNeedAUsernameLink);
            this.Controls.Add(this.pnlForgotYourPasswordLink);
            this.Controls.Add(this.pnlTopTextBoxes);
            this.Name = "AuthControl";
            this.Load += new System.EventHandler(this.AuthControl_Load);
            this.pnlTopTextBoxes.ResumeLayout(false);
            this.pnlTopTextBoxes.PerformLayout();
            this.pnlForgotYourPasswordLink.ResumeLayout(false);
            this.pnlForgotYourPasswordLink.PerformLayout();
            this.pnlOptions.ResumeLayout(false);
            this.pnlOptions.PerformLayout();
            this.pnlNeedAUsernameLink.ResumeLayout(false);
            this.pnlNeedAUsernameLink.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
		#endregion

        #region IAuthControl Members

        /// <summary>
        /// The explicit interface member forwards to the control's own Name.
        /// </summary>
        string IAuthControl.Name
        {
            get
            {
                return this.Name;
            }
            set
            {
                this.Name = value;
            }
        }

        #endregion

        private void AuthControl_Load(object sender, EventArgs e)
        {
            //the autocompletesource is only active in an STA.
            if (System.Threading.Thread.CurrentThread.GetApartmentState() ==
                System.Threading.ApartmentState.STA)
            {
                // Outside a single-threaded apartment this step is skipped, and the custom source
                // stays empty.
                txtUserName.AutoCompleteCustomSource = AutoCompleteHelper.LoadData("UserEntries.xml");
            }
            //set visibility of "Forgot your password" link.
            lnkForgotPassword.Visible = m_bShowForgotPasswordLink;
            //initially, the NeedAUsername link is not visible.
            pnlNeedAUsernameLink.Visible = false;
        }

        private void btnCancel_Click(object sender, System.EventArgs e)
		{
			// Passes this control as the sender, whereas the ForgotPassword and NeedAUsername
			// handlers pass on the clicked link label.
			if(Cancel != null)
			{
				EventArgs ee = new EventArgs();
				Cancel(this, ee);
			}
		}

		private void txtUserName_Enter(object sender, System.EventArgs e)
		{
			// Selecting everything on entry lets typing replace the previous value.
			txtUserName.SelectAll();
		}

		private void txtPassword_Enter(object sender, System.EventArgs e)
		{
			txtPassword.SelectAll();
		}

		private void logo_Click(object sender, System.EventArgs e)
		{
				// Opens a fixed address with the system's default handler.
				System.Diagnostics.Process.Start("http://vendor.example");
		}

        private void lnkForgotPassword_Click(object sender, EventArgs e)
        {
            if (this.ForgotPassword != null)
            {
                ForgotPassword(sender, e);
            }
        }

        private void lnkNeedAUsername_Click(object sender, EventArgs e)
        {
            if (NeedAUsername != null)
            {
                NeedAUsername(sender, e);
            }
        }

    }
}
