/*
 * A dialog that wraps a ClientSearchControl so the user can pick one or more clients. The
 * constructor hands the application object and programming points to the control and subscribes to
 * its ClientSelected event. The dialog ends with OK either from the OK button or from a selection
 * event, each time only after the control's ValidateForm(true) passes and
 * SetDataToCloseForm(false) has run. Callers read ClientIDs afterwards.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
    public class FormClientSearch : Form
    {
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        /// <summary>
        /// Uses a default caption and otherwise behaves like the full constructor.
        /// </summary>
        public FormClientSearch(Icon icon, ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints)
            : this(icon, "Search for client", appObject, programmingPoints)
        {
        }
        public FormClientSearch(Icon icon, string caption, ApplicationObject.clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;

            this.Text = caption;
            this.clientSearchControl1.ProgrammingPoints = programmingPoints;
            this.clientSearchControl1.AppObject = appObject;
            this.clientSearchControl1.ClientSelected += new ClientSearchControl.OnClientSelectedHandler(clientSearchControl1_ClientSelected);
        }

        #region Properties

        /// <summary>
        /// Read live from the control, so it reflects the selection at the moment the dialog
        /// closed.
        /// </summary>
        public List<Guid> ClientIDs
        {
            get { return this.clientSearchControl1.ClientIDs; }
        }

        /// <summary>
        /// Write-only; set it before showing the dialog so the control allows several selections.
        /// </summary>
        public bool AllowMultiSelect
        {
            set { this.clientSearchControl1.AllowMultiSelect = value; }
        }
        #endregion

        #region DB calls and business logic
        private void BtnOK_Click(object sender, System.EventArgs e)
        {
            // OK needs at least one selected ID and a passing validation; otherwise the dialog
            // stays open.
            if ((this.clientSearchControl1.ClientIDs.Count > 0) && (this.clientSearchControl1.ValidateForm(true)))
            {
                clientSearchControl1.SetDataToCloseForm(false);
                this.DialogResult = DialogResult.OK;
            }
        }

        private void clientSearchControl1_ClientSelected(Guid clientID, bool isClientSelectedIndexChanged)
        {
            // Selection-index changes are ignored; any other selection event closes the dialog
            // exactly as OK does.
            if (!isClientSelectedIndexChanged && this.clientSearchControl1.ValidateForm(true))
            {
                clientSearchControl1.SetDataToCloseForm(false);
                this.DialogResult = DialogResult.OK;                
            }
        }
        #endregion
        #region Windows Form Designer generated code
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormClientSearch));
            this.panelBottom = new System.Windows.Forms.Panel();
            this.BtnOK = new System.Windows.Forms.Button();
            this.clientSearchControl1 = new ZALDETIA.CenterpointUI.ClientSearchControl();
            this.panelBottom.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.BtnOK);
            resources.ApplyResources(this.panelBottom, "panelBottom");
            this.panelBottom.Name = "panelBottom";
            // 
            // BtnOK
            // 
            resources.ApplyResources(this.BtnOK, "BtnOK");
            this.BtnOK.Name = "BtnOK";
            this.BtnOK.Click += new System.EventHandler(this.BtnOK_Click);
            // 
            // clientSearchControl1
            // 
            resources.ApplyResources(this.clientSearchControl1, "clientSearchControl1");
            this.clientSearchControl1.Name = "clientSearchControl1";
            this.clientSearchControl1.Quote = null;
            // 
            // FormClientSearch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.clientSearchControl1);
            this.Controls.Add(this.panelBottom);
            this.Name = "FormClientSearch";
            this.panelBottom.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.Button BtnOK;
        private System.ComponentModel.IContainer components;
        private ClientSearchControl clientSearchControl1;
    }
}
