/*
 * Shows a modal license-agreement dialog when both the customer and the user require one, and
 * reports whether the user accepted it. CheckAndShowEULA is the entry point: it builds the form,
 * shows it, and records acceptance only when the result is Accept. Inside the form, the radio
 * buttons enable or disable Accept, the two buttons set a final state and close, and the closing
 * handler refuses to close while no final state is set. In vendor mode, extra labels show the user
 * name and the application name.
 */
using ZALDETIA.ApplicationObject;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using WeltaRia.CenterpointResources;

namespace WeltaRia.ClientApplication
{
    public class FormEULA : Form
    {
        HelpProvider hpHelpProvider;
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private IContainer components;

        private Button btnAccept;
        private Label lblLicenseAgreement;
        private RichTextBox txtEULA;
        private RadioButton radDoNotAgree;
        private RadioButton radAgree;
        private Button btnDecline;
        private Label lblMessage;
        private Label lblVendorMessage;

        private Label lblVendorUser;
        private Label lblVendorApplication;

        /// <summary>
        /// Starts at Nothing, and only the Accept and Decline button handlers move it to a final
        /// value. The closing handler reads it to decide whether the window may close.
        /// </summary>
        private AcceptDelineState UserAcceptance { get; set; }

        private FormEULA(clsApplicationObject appObj)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Text = Strings.EULAWindowTitle;
            this.UserAcceptance = AcceptDelineState.Nothing;
            // The CheckedChanged handler is already wired by InitializeComponent, so this fires it
            // and disables Accept. The dialog therefore opens with Accept unavailable until the
            // user picks the agree option.
            this.radDoNotAgree.Checked = true;
            this.txtEULA.Text = EULA.GetCurrentEULAText(appObj);
            this.Icon = appObj.AppConfig.ApplicationIconActual;

            // Each setter also reveals the shared vendor message label, so calling either one is
            // enough to show it.
            if (appObj.VendorMode)
            {
                this.SetVendorUsername(appObj.User.UserName);
                this.SetVendorApplication(appObj.AppConfig.ApplicationName);
            }
        }

        private void SetVendorUsername(string vendorUser)
        {
            this.lblVendorUser.Text = "User: " + vendorUser;
            this.lblVendorUser.Visible = true;
            this.lblVendorMessage.Visible = true;
        }
        private void SetVendorApplication(string vendorAppName)
        {
            this.lblVendorApplication.Text = "Application: " + vendorAppName;
            this.lblVendorApplication.Visible = true;
            this.lblVendorMessage.Visible = true;
        }

        private void btnDecline_Click(object sender, EventArgs e)
        {
            this.UserAcceptance = AcceptDelineState.Decline;
            this.Close();
        }

        private void btnAccept_Click(object sender, EventArgs e)
        {
            this.UserAcceptance = AcceptDelineState.Accept;
            this.Close();
        }

        private void radDoNotAgree_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radDoNotAgree.Checked == true)
            {
                this.UserAcceptance = AcceptDelineState.Nothing;
                this.btnAccept.Enabled = false;
            }
        }

        private void radAgree_CheckedChanged(object sender, EventArgs e)
        {
            if (this.radAgree.Checked == true)
            {
                // Choosing agree only enables the Accept button. Acceptance itself is recorded
                // only when Accept is clicked.
                this.UserAcceptance = AcceptDelineState.Nothing;
                this.btnAccept.Enabled = true;
            }
        }

        private void FormEULA_FormClosing(object sender, FormClosingEventArgs e)
        {
            // This cancels every close, including the title-bar close box, until Accept or Decline
            // has set a final state. As a result, Decline is the only way out without accepting.
            if (this.UserAcceptance == AcceptDelineState.Nothing)
            {
                e.Cancel = true;
                MessageBox.Show(this,
                                Strings.EULACloseWarning,
                                Strings.EULAWindowTitle,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Returns true when no agreement is needed, or when the user accepted and the acceptance
        /// was recorded. Returns false when the dialog ended with Decline.
        /// </summary>
        public static bool CheckAndShowEULA(clsApplicationObject appObj)
        {
            if (EULA.CustomerRequiresEULA(appObj) == true &&
                EULA.UserAcceptanceRequired(appObj) == true)
            {
                // The using block disposes the form after reading its state. ShowDialog hides a
                // form rather than disposing it, so the property can still be read here.
                using (FormEULA MyForm = new FormEULA(appObj))
                {
                    MyForm.ShowDialog();
                    if (MyForm.UserAcceptance == AcceptDelineState.Accept)
                    {
                        EULA.UpdateEULAAcceptance(appObj);
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the controls and applies text, sizes and positions from the form's resource
        /// entries. It also wires every event handler, so the handlers are live before the
        /// constructor sets the initial state.
        /// </summary>
        private void InitializeComponent()
        {
		    global::System.ComponentModel.ComponentResourceManager resources = new global::System.ComponentModel.ComponentResourceManager(typeof(FormEULA));
		    this.btnAccept = new Button();
		    this.lblLicenseAgreement = new Label();
		    this.txtEULA = new RichTextBox();
		    this.radDoNotAgree = new RadioButton();
		    this.radAgree = new RadioButton();
		    this.btnDecline = new Button();
		    this.lblMessage = new Label();
		    this.lblVendorMessage = new Label();
		    this.lblVendorUser = new Label();
		    this.lblVendorApplication = new Label();
		    this.SuspendLayout();
		    //
		    // btnAccept
		    //
		    resources.ApplyResources(this.btnAccept, "btnAccept");
		    this.btnAccept.Name = "btnAccept";
		    this.btnAccept.UseVisualStyleBackColor = true;
		    this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
		    //
		    // lblLicenseAgreement
		    //
		    resources.ApplyResources(this.lblLicenseAgreement, "lblLicenseAgreement");
		    this.lblLicenseAgreement.Name = "lblLicenseAgreement";
		    //
		    // txtEULA
		    //
		    resources.ApplyResources(this.txtEULA, "txtEULA");
		    this.txtEULA.Name = "txtEULA";
		    this.txtEULA.ReadOnly = true;
		    //
		    // radDoNotAgree
		    //
		    resources.ApplyResources(this.radDoNotAgree, "radDoNotAgree");
		    this.radDoNotAgree.Name = "radDoNotAgree";
		    this.radDoNotAgree.TabStop = true;
		    this.radDoNotAgree.UseVisualStyleBackColor = true;
		    this.radDoNotAgree.CheckedChanged += new EventHandler(this.radDoNotAgree_CheckedChanged);
		    //
		    // radAgree
		    //
		    resources.ApplyResources(this.radAgree, "radAgree");
		    this.radAgree.Name = "radAgree";
		    this.radAgree.TabStop = true;
		    this.radAgree.UseVisualStyleBackColor = true;
		    this.radAgree.CheckedChanged += new EventHandler(this.radAgree_CheckedChanged);
		    //
		    // btnDecline
		    //
		    resources.ApplyResources(this.btnDecline, "btnDecline");
		    this.btnDecline.Name = "btnDecline";
		    this.btnDecline.UseVisualStyleBackColor = true;
		    this.btnDecline.Click += new System.EventHandler(this.btnDecline_Click);
		    //
		    // lblMessage
		    //
		    resources.ApplyResources(this.lblMessage, "lblMessage");
		    this.lblMessage.Name = "lblMessage";
		    //
		    // lblVendorMessage
		    //
		    resources.ApplyResources(this.lblVendorMessage, "lblVendorMessage");
		    this.lblVendorMessage.Name = "lblVendorMessage";
		    //
		    // lblVendorUser
		    //
		    resources.ApplyResources(this.lblVendorUser, "lblVendorUser");
		    this.lblVendorUser.Name = "lblVendorUser";
		    //
		    // lblVendorApplication
		    //
		    resources.ApplyResources(this.lblVendorApplication, "lblVendorApplication");
		    this.lblVendorApplication.Name = "lblVendorApplication";
		    //
		    // FormEULA
		    //
		    resources.ApplyResources(this, "$this");
		    this.AcceptButton = this.btnAccept;
		    this.AutoScaleMode = AutoScaleMode.Font;
        this.Controls.Add(lblVendorApplication);
        this.Controls.Add(lblVendorUser);
        this.Controls.Add(lblVendorMessage);
        this.Controls.Add(lblMessage);
        this.Controls.Add(btnAccept);
        this.Controls.Add(lblLicenseAgreement);
        this.Controls.Add(txtEULA);
        this.Controls.Add(radDoNotAgree);
        this.Controls.Add(radAgree);
        this.Controls.Add(btnDecline);
        this.FormBorderStyle = FormBorderStyle.FixedSingle;
        this.MaximizeBox = false;
        this.Name = "FormEULA";
        this.FormClosing += new FormClosingEventHandler(this.FormEULA_FormClosing);

        this.ResumeLayout(false);
        this.PerformLayout();
        }

        /// <summary>
        /// Nothing means no final choice has been made yet, and the closing handler blocks closing
        /// in that state.
        /// </summary>
        private enum AcceptDelineState
        {
            Nothing = 0,
            Accept = 1,
            Decline = 2,
        }
    }
}
