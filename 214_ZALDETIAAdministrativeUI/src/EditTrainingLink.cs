/*
 * Edits one training link's display name and URL for a group, checks the URL by requesting it over
 * HTTP, and saves the link through the application object's remote data access. On load,
 * Initialize fills the text boxes from the link's custom values. ValidateData requires a name and
 * a reachable URL by calling ValidateURL, which btnTestLink also uses just to report a result.
 * SaveData writes the trimmed values onto the passed link object, stores them under the group's
 * IDs and sets Dirty, which EditTrainingGroup checks along with the dialog result.
 */
using System;
using System.Windows.Forms;
using System.Net;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.AdministrativeUI
{
    public class EditTrainingLink : Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Creating_Customized_Training.htm";
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Supplies the GroupID and CustomGroupID that the link is saved under.
        /// </summary>
        private TrainingGroup m_oGroup;
        /// <summary>
        /// Link being edited; SaveData writes its custom fields and its ID update into this same
        /// object, which the caller then reads.
        /// </summary>
        private TrainingLink m_oLink;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Button btnAccept;
        private System.Windows.Forms.Label lvlLink;
        private System.Windows.Forms.TextBox txtLink;
        private System.Windows.Forms.Button btnTestLink;
        private System.Windows.Forms.Button btnRefreshName;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.Button btnRefreshLink;
        private System.Windows.Forms.ToolTip ttpTraining;
        private System.Windows.Forms.ErrorProvider errorProviderArea;
        private System.Windows.Forms.Button btnSave;

        public EditTrainingLink(ApplicationObject.clsApplicationObject AppObject, TrainingGroup Group, TrainingLink Link)
        {
            InitializeComponent();

            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            m_oAppObject = AppObject;
            m_oGroup = Group;
            m_oLink = Link;
        }

        /// <summary>
        /// Returns true if a change has been made
        /// </summary>
        public bool Dirty
        {
            // False after load and true after any successful save, including Save clicks that
            // leave the dialog open.
            get;
            private set;
        }

        private void EditTrainingLink_Load(object sender, EventArgs e)
        {
            Initialize();
        }

        private void Initialize()
        {
            this.Dirty = false;

            // The refresh buttons restore the link's base Name and Link, so they are enabled only
            // for a link with a non-zero LinkID.
            btnRefreshName.Enabled = (m_oLink.LinkID != 0);
            btnRefreshLink.Enabled = (m_oLink.LinkID != 0);

            LoadLink();
        }

        private void LoadLink()
        {
            txtName.Text = m_oLink.CustomName;
            txtLink.Text = m_oLink.CustomLink;
        }

        private void btnTestLink_Click(object sender, EventArgs e)
        {
            string Message = string.Empty;
            // The request runs synchronously on the UI thread, so the wait cursor is shown, then
            // restored in both branches before the message box appears.
            Cursor = Cursors.WaitCursor;
            if (ValidateURL(ref Message))
            {
                Cursor = Cursors.Default;
                ZALDETIABox.Show(Message, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.Validation);
            }
            else
            {
                Cursor = Cursors.Default;
                ZALDETIABox.Show(Message, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.Validation, MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
            }
        }

        /// <summary>
        /// Returns true only if the request gets a response without throwing; Message carries the
        /// status code and description on success, or an error text on failure.
        /// </summary>
        private bool ValidateURL(ref string Message)
        {
            if (string.IsNullOrEmpty(txtLink.Text))
            {
                Message = AdministrativeUI.AdministrativeUIresources.Strings.NoLinkEntered;
                return false;
            }

            try
            {
                if (!(txtLink.Text.StartsWith("http://") || txtLink.Text.StartsWith("https://")))
                {
                    txtLink.Text = txtLink.Text.Insert(0, "http://");
                }

                HttpWebRequest oRequest = WebRequest.Create(txtLink.Text) as HttpWebRequest;
                // Timeout is in milliseconds, so 30000 allows 30 seconds.
                oRequest.Timeout = 30000;

                // HttpWebRequest throws WebException for error statuses such as 404, so reaching
                // this block means a success response.
                using (HttpWebResponse oResponse = oRequest.GetResponse() as HttpWebResponse)
                {
                    Message = string.Format(
                        ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.WebResponseStatusCode + " {0} " + Environment.NewLine + ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.WebResponseStatusDescription + " {1}",
                        oResponse.StatusCode, oResponse.StatusDescription);
                    oResponse.Close();
                }

                return true;
            }
            catch (WebException error)
            {
                // With a response, such as a 404, its code and description are shown; without one,
                // as on a name lookup failure or timeout, the exception message is used.
                if (error.Response != null)
                {
                    Message = string.Format(    AdministrativeUI.AdministrativeUIresources.Strings.UrlValidationError + Environment.NewLine + AdministrativeUI.AdministrativeUIresources.Strings.WebResponseStatusCode + " {0} " + Environment.NewLine +
                    AdministrativeUI.AdministrativeUIresources.Strings.WebResponseStatusDescription + " {1}",
                        ((HttpWebResponse)error.Response).StatusCode,
                        ((HttpWebResponse)error.Response).StatusDescription);
                }
                else
                {
                    Message = AdministrativeUI.AdministrativeUIresources.Strings.UrlValidationError + Environment.NewLine + error.Message;
                }

                return false;
            }
            catch (Exception error)
            {
                // Any other exception, such as a malformed URL rejected by WebRequest.Create, is
                // reported the same way.
                Message = AdministrativeUI.AdministrativeUIresources.Strings.UrlValidationError + Environment.NewLine + error.Message;
                return false;
            }
        }

        /// <summary>
        /// Both checks run even when the first fails, so name and URL errors can show together; the
        /// URL check makes a network request on every save attempt.
        /// </summary>
        private bool ValidateData()
        {
            bool IsValid = true;
            errorProviderArea.Clear();

            if (txtName.Text == string.Empty)
            {
                IsValid = false;
                errorProviderArea.SetError(txtName, ZALDETIA.AdministrativeUI.AdministrativeUIresources.Strings.ANameIsRequired);
            }

            string strValidationMessage = string.Empty;
            if (!ValidateURL(ref strValidationMessage))
            {
                IsValid = false;
                errorProviderArea.SetError(txtLink, strValidationMessage);
            }

            return IsValid;
        }

        private void SaveData()
        {
            m_oLink.CustomName = txtName.Text.Trim();
            m_oLink.CustomLink = txtLink.Text.Trim();

            // The save's return value is handed to UpdateCustomID; EditTrainingGroup adds a new
            // link only if CustomLinkID is positive afterwards.
            m_oLink.UpdateCustomID(m_oAppObject.RemoteDataAccessSQL.UpdateCustomTrainingLink(m_oGroup.GroupID, m_oGroup.CustomGroupID, m_oLink.Customization));

            this.Dirty = true;
        }

        private void btnRefreshName_Click(object sender, EventArgs e)
        {
            txtName.Text = m_oLink.Name;
        }

        private void btnRefreshLink_Click(object sender, EventArgs e)
        {
            txtLink.Text = m_oLink.Link;
        }

        /// <summary>
        /// Shared by btnAccept and btnSave: only Accept sets DialogResult.OK and closes, while Save
        /// keeps the dialog open with Dirty set.
        /// </summary>
        private void btnAccept_Click(object sender, EventArgs e)
        {
            this.Cursor = Cursors.WaitCursor;

            if (ValidateData())
            {
                SaveData();

                if (sender == btnAccept)
                {
                    this.DialogResult = DialogResult.OK;
                }
            }

            this.Cursor = Cursors.Default;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(EditTrainingLink));
            this.btnClose = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.lvlLink = new System.Windows.Forms.Label();
            this.txtLink = new System.Windows.Forms.TextBox();
            this.btnTestLink = new System.Windows.Forms.Button();
            this.btnRefreshName = new System.Windows.Forms.Button();
            this.lblName = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.btnRefreshLink = new System.Windows.Forms.Button();
            this.ttpTraining = new System.Windows.Forms.ToolTip(this.components);
            this.btnSave = new System.Windows.Forms.Button();
            this.errorProviderArea = new System.Windows.Forms.ErrorProvider(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderArea)).BeginInit();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnClose.Name = "btnClose";
            this.ttpTraining.SetToolTip(this.btnClose, resources.GetString("btnClose.ToolTip"));
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.Name = "btnAccept";
            this.ttpTraining.SetToolTip(this.btnAccept, resources.GetString("btnAccept.ToolTip"));
            this.btnAccept.UseVisualStyleBackColor = true;
            this.btnAccept.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // lvlLink
            // 
            resources.ApplyResources(this.lvlLink, "lvlLink");
            this.lvlLink.Name = "lvlLink";
            // 
            // txtLink
            // 
            resources.ApplyResources(this.txtLink, "txtLink");
            this.txtLink.Name = "txtLink";
            // 
            // btnTestLink
            // 
            resources.ApplyResources(this.btnTestLink, "btnTestLink");
            this.btnTestLink.Name = "btnTestLink";
            this.ttpTraining.SetToolTip(this.btnTestLink, resources.GetString("btnTestLink.ToolTip"));
            this.btnTestLink.UseVisualStyleBackColor = true;
            this.btnTestLink.Click += new System.EventHandler(this.btnTestLink_Click);
            // 
            // btnRefreshName
            // 
            resources.ApplyResources(this.btnRefreshName, "btnRefreshName");
            this.btnRefreshName.Name = "btnRefreshName";
            this.ttpTraining.SetToolTip(this.btnRefreshName, resources.GetString("btnRefreshName.ToolTip"));
            this.btnRefreshName.UseVisualStyleBackColor = true;
            this.btnRefreshName.Click += new System.EventHandler(this.btnRefreshName_Click);
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // btnRefreshLink
            // 
            resources.ApplyResources(this.btnRefreshLink, "btnRefreshLink");
            this.btnRefreshLink.Name = "btnRefreshLink";
            this.ttpTraining.SetToolTip(this.btnRefreshLink, resources.GetString("btnRefreshLink.ToolTip"));
            this.btnRefreshLink.UseVisualStyleBackColor = true;
            this.btnRefreshLink.Click += new System.EventHandler(this.btnRefreshLink_Click);
            // 
            // btnSave
            // 
            resources.ApplyResources(this.btnSave, "btnSave");
            this.btnSave.Name = "btnSave";
            this.ttpTraining.SetToolTip(this.btnSave, resources.GetString("btnSave.ToolTip"));
            this.btnSave.UseVisualStyleBackColor = true;
            this.btnSave.Click += new System.EventHandler(this.btnAccept_Click);
            // 
            // errorProviderArea
            // 
            this.errorProviderArea.ContainerControl = this;
            // 
            // EditTrainingLink
            // 
            this.AcceptButton = this.btnAccept;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.btnSave);
            this.Controls.Add(this.btnRefreshLink);
            this.Controls.Add(this.btnRefreshName);
            this.Controls.Add(this.lblName);
            this.Controls.Add(this.txtName);
            this.Controls.Add(this.btnTestLink);
            this.Controls.Add(this.txtLink);
            this.Controls.Add(this.lvlLink);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.btnAccept);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditTrainingLink";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.EditTrainingLink_Load);
            ((System.ComponentModel.ISupportInitialize)(this.errorProviderArea)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
