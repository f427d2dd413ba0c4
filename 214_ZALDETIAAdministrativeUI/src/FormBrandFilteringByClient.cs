namespace ZALDETIA.AdministrativeUI
{
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using ZALDETIA.ApplicationObject;

    /// <summary>
    /// Hosts the brand filtering control filling the whole form. Closing the form is passed to that
    /// control's handler.
    /// </summary>
    public class FormBrandFilteringByClient : Form
    {
        #region vars
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        #endregion
        // This is the container that holds objects that we don't directly see.
        private IContainer components = null;
        private CtrlBrandFilteringByClient ctrlBrandFilteringByClient;

        public FormBrandFilteringByClient(clsApplicationObject appObject, Icon icon)
        {
            // Created before InitializeComponent, which configures this control and adds it to the
            // form. Created later, it would still be null there.
            this.ctrlBrandFilteringByClient = new CtrlBrandFilteringByClient(appObject, icon);
            this.InitializeComponent();
            this.hpHelpProvider = new HelpProvider();
            // Set help parameters on the form
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
            // Set after InitializeComponent so applying the form's resources cannot replace the
            // caller's icon.
            this.Icon = icon;
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (this.components != null) this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// This is the user-defined sub that is called by the .NET environment.
        /// This is the code that was provided by the editor.  Do  not modify it.
        /// Instead, use the Windows Forms Designer.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new ComponentResourceManager(typeof(FormBrandFilteringByClient));
            this.SuspendLayout();
            // 
            // ctrlBrandFilteringByClient
            // 
            resources.ApplyResources(this.ctrlBrandFilteringByClient, "ctrlBrandFilteringByClient");
            this.ctrlBrandFilteringByClient.Name = "ctrlBrandFilteringByClient";
            this.ctrlBrandFilteringByClient.Dock = DockStyle.Fill; 
            // 
            // FormBrandFilteringByClient
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ctrlBrandFilteringByClient);
            this.Name = "FormBrandFilteringByClient";
            this.ShowInTaskbar = false;
            this.FormClosing += new FormClosingEventHandler(this.ctrlBrandFilteringByClient.FormBrandFilteringByClient_FormClosing);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
