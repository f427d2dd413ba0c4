/*
 * Shows a modal dialog that takes a new password twice, checks it and saves it through the user
 * data-access layer. The constructor shows or hides the expired-password message and the
 * requirements panel, and shrinks the form by the height of each panel it hides. It then loads the
 * current user's record through Initialize. Submit runs its checks in a fixed order. If they pass,
 * it works out an expiration period, saves the password, copies it onto the user object and closes
 * with OK. The caller then reads Password and Salt.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using System.Security.Cryptography;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.UserManagement
{
	/// <summary>
	/// Summary description for ChangePassword.
	/// </summary>
	public class ChangePassword : System.Windows.Forms.Form
	{
        #region     Variable Declarations

		//help
        private System.Windows.Forms.HelpProvider hpHelpProvider;
		/// <summary>
		/// The help provider opens this compiled help file at this topic when the form's help
		/// button or F1 is used.
		/// </summary>
		private const string HELP_FILE_NAME  = "CenterPoint.chm";                                //	Help file (compiled html)
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Change_Password.htm";	//  Help file top level Help topic

		// UserID
		System.Guid m_CurrentUserID;
        /// <summary>
        /// Set by Initialize from GetUserInfo. If it is null, Submit reports a session timeout and
        /// cancels instead of validating.
        /// </summary>
        private UserDataMgt m_CurrentUser;

        private clsApplicationConfiguration				m_ConfigObject;

        //user object
        private ZALDETIA.User.clsUser m_User;
		

		/// <summary>
		/// When true, an empty or whitespace-only password gets past both the Submit blank check
		/// and the Validating handler.
		/// </summary>
		private bool m_AllowNoPassword;

		private System.Windows.Forms.Label lbl_Password;
		private System.Windows.Forms.TextBox txb_Password;
		private System.Windows.Forms.Button btn_Submit;
		private System.Windows.Forms.Button btn_Cancel;
		private System.Windows.Forms.Label lbl_Password2;
		private System.Windows.Forms.TextBox txb_Password2;
		
		private System.Windows.Forms.ErrorProvider errorProvider1;
		private System.Windows.Forms.Panel pnlNewPwd;
		private System.Windows.Forms.Panel pnlMessage;
		private System.Windows.Forms.Label lblMessage;
        private System.ComponentModel.IContainer components;

		/// <summary>
		/// Stays null until a successful submit, where UpdatePassword fills it through its out
		/// parameter. The Salt property exposes it to the caller.
		/// </summary>
		private byte[] m_Salt;
        private System.Windows.Forms.Panel panelRequirements;
        private System.Windows.Forms.Label lblRequirements;
        private AProgrammingPoints m_oProgrammingPoints;

        #endregion

        #region "Fucntions"
        public ChangePassword(System.Guid UserID, clsApplicationConfiguration configObject, ZALDETIA.User.clsUser User, bool bPasswordExpired, AProgrammingPoints ProgrammingPoints, bool AllowNoPassword)
		{
           
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            //set up help provider
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
	        hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
	        hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            
			//initialize
			m_CurrentUserID = UserID;
			m_ConfigObject  = configObject;
            m_User = User;
            m_oProgrammingPoints = ProgrammingPoints;
			m_AllowNoPassword = AllowNoPassword;
			if (bPasswordExpired)
			{
				lblMessage.Text = configObject.PasswordExpiredMessage;
			}
			else
			{
				// The panel's height is taken off the form so that hiding it leaves no blank band.
				// The same adjustment is made for the requirements panel below.
				this.Height -= pnlMessage.Height;
				pnlMessage.Visible = false;
			}

            //Display a message that lists the user's new password requirements.
            if ((m_ConfigObject.UseEnhancedPasswordCriteria == true) && (m_oProgrammingPoints != null))
            {
                // Validating an empty password is how the requirement list is gathered. Whatever
                // ErrorMessage comes back is shown as the list, and an empty message hides the
                // panel.
                ValidatePasswordParameters oValidateParameters = new ValidatePasswordParameters(string.Empty, m_ConfigObject);
                this.m_oProgrammingPoints.ValidatePassword(oValidateParameters);
                //If there are requirements to display, then show them in the label.
                if (!string.IsNullOrEmpty(oValidateParameters.ErrorMessage))
                {
                    lblRequirements.Text = UserManagementResources.Strings.ThePasswordMustMeetTheFollowingRequirements + Environment.NewLine + oValidateParameters.ErrorMessage;
                }
                //If there aren't requirements to display, then hide the panel.
                else
                {
                    this.Height -= this.panelRequirements.Height;
                    this.panelRequirements.Visible = false;
                }
            }
            //If there is no programming point available, or we aren't using enhanced password criteria then don't display the message.
            else
            {
                this.Height -= this.panelRequirements.Height;
                this.panelRequirements.Visible = false;
            }

            //initialize
            Initialize();

			//set focus
			txb_Password.Focus();
		}
	

		private void Initialize()
		{
            // The result is not checked here. A null user is only caught when Submit is clicked.
            UserDataMgt userDataMgt = ClassLibrary.GetUserInfo(this.m_ConfigObject, this.m_User);

            this.Text = UserManagementResources.Strings.ChangePassword;
			
			//store the module object
            m_CurrentUser = userDataMgt;
		}

		/// <summary>
		/// Returns the raw text of the first box and does no checking itself. It is meant to be
		/// read after the dialog returns OK.
		/// </summary>
		public string Password
		{
			get
			{
				return txb_Password.Text;
			}
		}

		public byte[] Salt
		{
			get
			{
				return m_Salt;
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );

        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChangePassword));
            this.lbl_Password = new System.Windows.Forms.Label();
            this.txb_Password = new System.Windows.Forms.TextBox();
            this.btn_Submit = new System.Windows.Forms.Button();
            this.btn_Cancel = new System.Windows.Forms.Button();
            this.lbl_Password2 = new System.Windows.Forms.Label();
            this.txb_Password2 = new System.Windows.Forms.TextBox();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.pnlNewPwd = new System.Windows.Forms.Panel();
            this.pnlMessage = new System.Windows.Forms.Panel();
            this.lblMessage = new System.Windows.Forms.Label();
            this.panelRequirements = new System.Windows.Forms.Panel();
            this.lblRequirements = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.pnlNewPwd.SuspendLayout();
            this.pnlMessage.SuspendLayout();
            this.panelRequirements.SuspendLayout();
            this.SuspendLayout();
            // 
            // lbl_Password
            // 
            resources.ApplyResources(this.lbl_Password, "lbl_Password");
            this.lbl_Password.Name = "lbl_Password";
            // 
            // txb_Password
            // 
            resources.ApplyResources(this.txb_Password, "txb_Password");
            this.txb_Password.Name = "txb_Password";
            this.txb_Password.Validating += new System.ComponentModel.CancelEventHandler(this.txb_Password_Validating);
            this.txb_Password.Validated += new System.EventHandler(this.txb_Password_Validated);
            // 
            // btn_Submit
            // 
            resources.ApplyResources(this.btn_Submit, "btn_Submit");
            this.btn_Submit.Name = "btn_Submit";
            this.btn_Submit.Click += new System.EventHandler(this.OnClickSubmit);
            // 
            // btn_Cancel
            // 
            this.btn_Cancel.CausesValidation = false;
            this.btn_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.btn_Cancel, "btn_Cancel");
            this.btn_Cancel.Name = "btn_Cancel";
            this.btn_Cancel.Click += new System.EventHandler(this.OnClickCancel);
            // 
            // lbl_Password2
            // 
            resources.ApplyResources(this.lbl_Password2, "lbl_Password2");
            this.lbl_Password2.Name = "lbl_Password2";
            // 
            // txb_Password2
            // 
            resources.ApplyResources(this.txb_Password2, "txb_Password2");
            this.txb_Password2.Name = "txb_Password2";
            // 
            // errorProvider1
            // 
            this.errorProvider1.ContainerControl = this;
            this.errorProvider1.DataMember = "";
            // 
            // pnlNewPwd
            // 
            resources.ApplyResources(this.pnlNewPwd, "pnlNewPwd");
            this.pnlNewPwd.Controls.Add(this.txb_Password2);
            this.pnlNewPwd.Controls.Add(this.lbl_Password2);
            this.pnlNewPwd.Controls.Add(this.btn_Cancel);
            this.pnlNewPwd.Controls.Add(this.btn_Submit);
            this.pnlNewPwd.Controls.Add(this.txb_Password);
            this.pnlNewPwd.Controls.Add(this.lbl_Password);
            this.pnlNewPwd.Name = "pnlNewPwd";
            // 
            // pnlMessage
            // 
            resources.ApplyResources(this.pnlMessage, "pnlMessage");
            this.pnlMessage.Controls.Add(this.lblMessage);
            this.pnlMessage.Name = "pnlMessage";
            // 
            // lblMessage
            // 
            resources.ApplyResources(this.lblMessage, "lblMessage");
            this.lblMessage.Name = "lblMessage";
            // 
            // panelRequirements
            // 
            resources.ApplyResources(this.panelRequirements, "panelRequirements");
            this.panelRequirements.Controls.Add(this.lblRequirements);
            this.panelRequirements.Name = "panelRequirements";
            // 
            // lblRequirements
            // 
            resources.ApplyResources(this.lblRequirements, "lblRequirements");
            this.lblRequirements.Name = "lblRequirements";
            // 
            // ChangePassword
            // 
            this.AcceptButton = this.btn_Submit;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btn_Cancel;
            this.Controls.Add(this.pnlNewPwd);
            this.Controls.Add(this.panelRequirements);
            this.Controls.Add(this.pnlMessage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ChangePassword";
            this.ShowInTaskbar = false;
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.pnlNewPwd.ResumeLayout(false);
            this.pnlNewPwd.PerformLayout();
            this.pnlMessage.ResumeLayout(false);
            this.pnlMessage.PerformLayout();
            this.panelRequirements.ResumeLayout(false);
            this.panelRequirements.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
        
        /// <summary>
        /// Hashes the candidate with the stored salt and compares Base64 strings. If either stored
        /// value is null it returns false, so a user with no stored hash never gets the same-as-old
        /// error.
        /// </summary>
        public bool IsSamePassword(string password, byte[] hashedPassword, byte[] salt)
        {
            if (hashedPassword == null || salt == null)
                    return false;
            return Hash.HashCenterPointUserPassword(salt, password).Base64.Equals(Convert.ToBase64String(hashedPassword));
        }

		private void OnClickSubmit(object sender, System.EventArgs e)
		{
			// The checks form one else-if chain, so only the first failure is reported. The order
			// matters: a mismatch is reported before a blank, and the programming-point rules run
			// only after all built-in checks pass.
			bool bValid = true;

			//check to see if we have a valid user id
			if (m_CurrentUser == null)
			{
				MessageBox.Show(UserManagementResources.Strings.ASessionTimeoutHasOccurred, UserManagementResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
				OnClickCancel(sender, e);
				return;
			}

            if (txb_Password.Text.CompareTo(txb_Password2.Text) != 0)
            {
                MessageBox.Show(UserManagementResources.Strings.PasswordMatchError, UserManagementResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);

                // Both boxes are cleared and focus goes back to the first, so the user must retype
                // both. The same happens for the blank, same-as-old and space failures.
                txb_Password.Text    = "";
                txb_Password2.Text   = "";
                txb_Password.Focus();

                bValid = false;
            }
            else if (txb_Password.Text.Trim().Length == 0 && !m_AllowNoPassword)
            {
                MessageBox.Show(UserManagementResources.Strings.PasswordBlankError, UserManagementResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);

                txb_Password.Text  = "";
                txb_Password2.Text = "";
                txb_Password.Focus();

                bValid = false;
			}
			else if (IsSamePassword(txb_Password.Text, m_CurrentUser.HashedPassword, m_CurrentUser.Salt))
			{
				MessageBox.Show(UserManagementResources.Strings.PasswordSameAsOldError, UserManagementResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);

				txb_Password.Text  = "";
				txb_Password2.Text = "";
				txb_Password.Focus();

				bValid = false;
			}
			else if (txb_Password.Text.IndexOf(" ") >= 0)
			{
				MessageBox.Show(UserManagementResources.Strings.PasswordCannotContainSpaces, UserManagementResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);

				txb_Password.Text  = "";
				txb_Password2.Text = "";
				txb_Password.Focus();

				bValid = false;
			}
			//Do special password validation if needed.
			else if (m_oProgrammingPoints != null)
			{
				// Unlike the earlier failures, this one keeps the typed text in both boxes.
				ValidatePasswordParameters oValidateParameters = new ValidatePasswordParameters(txb_Password.Text, m_ConfigObject);
				this.m_oProgrammingPoints.ValidatePassword(oValidateParameters);
				if (oValidateParameters.IsValid == false)
				{
					MessageBox.Show(UserManagementResources.Strings.ThePasswordEnteredIsInvalidDueToTheFollowingReasons + Environment.NewLine + oValidateParameters.ErrorMessage, UserManagementResources.Strings.Error, MessageBoxButtons.OK, MessageBoxIcon.Error);
					bValid = false;
				}
			}

			//got a valid module object and password
			if (bValid)
			{
				// If neither branch below ran, this zero would be what UpdatePassword receives.
				int passwordExpirationTime = 0; //setup for failure

               
				//set the password - byte array will be created in the data layer
				m_CurrentUser.Password = txb_Password.Text;

                IUserManagementDataAccess mgr = ClassLibrary.CreateWebDataAccess(m_ConfigObject, m_User);

			   if (m_ConfigObject.UseProtoTypicalPasswordExpirationRules)
			   {
				   //calculate when the password will expire - based upon its original duration and its current expiration date

				   // calculate number of days now until old password expires
				   TimeSpan expiringIn = m_CurrentUser.PasswordExpirationDate - DateTime.Today;
				   // Days truncates toward zero and goes negative once the old expiry has passed.
				   // Example: internal default 90 days with the old password expiring in 10 days
				   // gives 90 - 10 = 80. Expired 5 days ago gives 90 - (-5) = 95.
				   int currentDaysUntilOldPasswordExpires = expiringIn.Days;

				   // now add configured default password expiration time for manufacturer or customer; then take out the old password expiration time, 
				   // as now we want to base the new expiration date based upon the number of days left of the old password.
				   if (m_CurrentUser.Manufacturer)
				   {                     
					   passwordExpirationTime = (m_ConfigObject.PasswordExpirationDaysInternal - currentDaysUntilOldPasswordExpires);
				   }
				   else
				   {
					   passwordExpirationTime = (m_ConfigObject.PasswordExpirationDaysExternal - currentDaysUntilOldPasswordExpires);
				   }
				}
				//Use this code when not using prototypical password expiration days so every password gets the same expiration rules applied.
				else
				{
					// Without the prototypical rules, the period depends only on whether the user
					// is a manufacturer.
					if (m_CurrentUser.Manufacturer)
					{
						passwordExpirationTime = (m_ConfigObject.PasswordExpirationDaysInternal);
					}
					else
					{
						passwordExpirationTime = (m_ConfigObject.PasswordExpirationDaysExternal);
					}
				}
				

				//save the password to the database
				mgr.UpdatePassword(m_CurrentUser, passwordExpirationTime, out m_Salt);

				//update the password only on the user object
				m_User.Password = m_CurrentUser.Password;
				
				//set the return value
				this.DialogResult = DialogResult.OK;

			}
		}

		private void OnClickCancel(object sender, System.EventArgs e)
		{
			// Also reached from Submit on a session timeout. The Cancel button itself has
			// CausesValidation off, so it closes without running the Validating handler.
			Invalidate();
			this.DialogResult = DialogResult.Cancel;
		}

		#region     Field Validation
		private void ValidatePassword()
		{


		// Signals failure by throwing, so the Validating handler can show the exception message
		// next to the box.
		if ((!m_AllowNoPassword && txb_Password.Text.Trim().Length == 0))
			{
				throw new FormatException(UserManagementResources.Strings.PasswordRequiredError);
			}	
		}

		private void txb_Password_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			try
			{
				ValidatePassword();
			}
			catch (System.Exception exc)
			{
				// Cancelling keeps focus in the box. Its text is selected so the user can
				// overwrite it.
				e.Cancel = true;
				txb_Password.Select(0, txb_Password.Text.Length);
				errorProvider1.SetError(this.txb_Password, exc.Message);
			}		
		}
		#endregion

		private void txb_Password_Validated(object sender, System.EventArgs e)
		{
			// Runs only after validation succeeds and clears any error icon left from an earlier
			// failure.
			errorProvider1.SetError(this.txb_Password, "");		
		}
    }
}
