/*
 * Shows a small dialog that asks for a quote name and a project name, prefilled from
 * configuration. The project can also be picked through a shared project search. On OK the inputs
 * are validated, project details are applied through NewQuoteShared, and both names are written
 * onto the quote passed in, which the caller reads afterwards. Cancel leaves that quote untouched.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using WeltaRia;

namespace WeltaRia
{
    public class FormQuoteAndProjectName : Form
    {
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/New_Quote_Form.htm";

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation _quote;
        private ZALDETIA.ApplicationObject.clsApplicationObject _appObject;

        private IContainer components;
        private Panel pnlQuoteName;
        private TextBox txtQuoteName;
        private Label lblQuoteName;
        private Panel pnlProjectName;
        private ComboBox comboProjectName;
        private Button btnProjSearch;
        private Label lblProjectName;
        private Panel pnlButtons;
        private Panel pnlMainButtons;
        private Button BtnCancel;
        private Button BtnOK;

        /// <summary>
        /// The quote passed in is edited in place on OK, so the caller keeps and reads the same
        /// instance.
        /// </summary>
        public FormQuoteAndProjectName(Icon icon, ZALDETIA.ApplicationObject.clsApplicationObject appObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            InitializeComponent();

            // Provide context sensitive help.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            _appObject = appObject;
            _quote = quote;

            this.Icon = icon;

            // The label's resource text carries a {0} placeholder that receives the singular quote
            // name.
            lblQuoteName.Text = string.Format(lblQuoteName.Text, appObject.AppConfig.SystemNameRetailQuoteSingularCaps);

            // A configured length of zero or less leaves the control's default MaxLength in place.
            if (appObject.AppConfig.QuoteNameMaxLength > 0)
            {
                txtQuoteName.MaxLength = appObject.AppConfig.QuoteNameMaxLength;
            }
            if (appObject.AppConfig.ProjectNameMaxLength > 0)
            {
                comboProjectName.MaxLength = appObject.AppConfig.ProjectNameMaxLength;
            }

            txtQuoteName.Text = appObject.AppConfig.DefaultQuoteName;
            comboProjectName.Text = appObject.AppConfig.DefaultProjectName;
        }

        private void btnProjSearch_Click(object sender, EventArgs e)
        {
            // An empty or whitespace result means no project was chosen, and the combo stays as it
            // was.
            string projName = NewQuoteShared.PerformProjectSearch(_appObject, _quote);

            if (!string.IsNullOrWhiteSpace(projName))
            {
                // Adds the name only if it is missing, so repeated searches for the same project
                // do not create duplicate entries.
                if (!comboProjectName.Items.Contains(projName))
                {
                    comboProjectName.Items.Add(projName);
                }
                comboProjectName.SelectedItem = projName;
            }
        }

        private bool ValidateForm(bool ShowErrors)
        {
            // Quote names are trimmed before the check, so whitespace-only input fails; project
            // names are not trimmed, so whitespace-only input passes.
            if (txtQuoteName.Text.Trim().Length == 0)
            {
                // Resetting DialogResult keeps the modal dialog open while the user corrects the
                // field.
                this.DialogResult = System.Windows.Forms.DialogResult.None;
                if (ShowErrors)
                {
                   ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseInputQuoteNameToContinue, CenterpointQuoteControlsResources.Strings.Warning);
                }
                // Focus moves to the first failing field; the quote name is checked before the
                // project name.
                txtQuoteName.Focus();
                return false;
            }
            if (comboProjectName.Text.Length == 0)
            {
                this.DialogResult = System.Windows.Forms.DialogResult.None;
                if (ShowErrors)
                {
                  ZALDETIA.CommonLibrary.ZALDETIABox.Show(CenterpointQuoteControlsResources.Strings.PleaseInputProjectNameToContinue, CenterpointQuoteControlsResources.Strings.Warning);
                }
                comboProjectName.Focus();
                return false;
            }
            return true;
        }

        private void SetDataToCloseForm(DialogResult eResult)
        {
            // Both names are copied as typed, without trimming.
            _quote.QuotationName = (txtQuoteName.Text);
            _quote.ProjectName = (comboProjectName.Text);

            // Setting a result other than None closes the modal dialog with that result.
            this.DialogResult = eResult;
        }

        private void BtnOK_Click(object sender, EventArgs e)
        {
            if (!ValidateForm(true))
                return;

            // Project info is applied before the names are written, using the combo text that just
            // passed validation.
            NewQuoteShared.SetProjectInfo(_appObject, _quote, comboProjectName.Text);

            SetDataToCloseForm(DialogResult.OK);
        }

        private void BtnCancel_Click(object sender, EventArgs e)
        {
            // The quote is left unchanged on cancel.
            this.DialogResult = DialogResult.Cancel;
        }

        /// <summary>
        /// Clean up any resources being used.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuoteAndProjectName));
            this.pnlQuoteName = new System.Windows.Forms.Panel();
            this.txtQuoteName = new System.Windows.Forms.TextBox();
            this.lblQuoteName = new System.Windows.Forms.Label();
            this.pnlProjectName = new System.Windows.Forms.Panel();
            this.comboProjectName = new System.Windows.Forms.ComboBox();
            this.btnProjSearch = new System.Windows.Forms.Button();
            this.lblProjectName = new System.Windows.Forms.Label();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.pnlMainButtons = new System.Windows.Forms.Panel();
            this.BtnCancel = new System.Windows.Forms.Button();
            this.BtnOK = new System.Windows.Forms.Button();
            this.pnlQuoteName.SuspendLayout();
            this.pnlProjectName.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.pnlMainButtons.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlQuoteName
            // 
            resources.ApplyResources(this.pnlQuoteName, "pnlQuoteName");
            this.pnlQuoteName.Controls.Add(this.txtQuoteName);
            this.pnlQuoteName.Controls.Add(this.lblQuoteName);
            this.pnlQuoteName.Name = "pnlQuoteName";
            // 
            // txtQuoteName
            // 
            resources.ApplyResources(this.txtQuoteName, "txtQuoteName");
            this.txtQuoteName.Name = "txtQuoteName";
            // 
            // lblQuoteName
            // 
            resources.ApplyResources(this.lblQuoteName, "lblQuoteName");
            this.lblQuoteName.Name = "lblQuoteName";
            // 
            // pnlProjectName
            // 
            resources.ApplyResources(this.pnlProjectName, "pnlProjectName");
            this.pnlProjectName.Controls.Add(this.comboProjectName);
            this.pnlProjectName.Controls.Add(this.btnProjSearch);
            this.pnlProjectName.Controls.Add(this.lblProjectName);
            this.pnlProjectName.Name = "pnlProjectName";
            // 
            // comboProjectName
            // 
            resources.ApplyResources(this.comboProjectName, "comboProjectName");
            this.comboProjectName.Name = "comboProjectName";
            // 
            // btnProjSearch
            // 
            resources.ApplyResources(this.btnProjSearch, "btnProjSearch");
            this.btnProjSearch.Name = "btnProjSearch";
            this.btnProjSearch.Click += new System.EventHandler(this.btnProjSearch_Click);
            // 
            // lblProjectName
            // 
            resources.ApplyResources(this.lblProjectName, "lblProjectName");
            this.lblProjectName.Name = "lblProjectName";
            // 
            // pnlButtons
            // 
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Controls.Add(this.pnlMainButtons);
            this.pnlButtons.Name = "pnlButtons";
            // 
            // pnlMainButtons
            // 
            this.pnlMainButtons.Controls.Add(this.BtnCancel);
            this.pnlMainButtons.Controls.Add(this.BtnOK);
            resources.ApplyResources(this.pnlMainButtons, "pnlMainButtons");
            this.pnlMainButtons.Name = "pnlMainButtons";
            // 
            // BtnCancel
            // 
            resources.ApplyResources(this.BtnCancel, "BtnCancel");
            this.BtnCancel.Name = "BtnCancel";
            this.BtnCancel.Click += new System.EventHandler(this.BtnCancel_Click);
            // 
            // BtnOK
            // 
            resources.ApplyResources(this.BtnOK, "BtnOK");
            this.BtnOK.Name = "BtnOK";
            this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
            // 
            // FormQuoteAndProjectName
            // 
            this.AcceptButton = this.BtnOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.BtnCancel;
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.pnlQuoteName);
            this.Controls.Add(this.pnlProjectName);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "FormQuoteAndProjectName";
            this.pnlQuoteName.ResumeLayout(false);
            this.pnlQuoteName.PerformLayout();
            this.pnlProjectName.ResumeLayout(false);
            this.pnlProjectName.PerformLayout();
            this.pnlButtons.ResumeLayout(false);
            this.pnlMainButtons.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
