/*
 * Builds a dialog that hosts one CtrlCentralizedProductFilterRules control, made from the
 * application object and icon, and lays it out from the form's resources. It also ties F1 and the
 * title-bar help button to a fixed topic in a compiled help file.
 */
using System.Drawing;
using System.IO.IsolatedStorage;
using System.Windows.Forms;
using System.Xml.XPath;

using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationConfiguration;

namespace ZALDETIA.AdministrativeUI
{
    public class FormCentralizedProductFilterRules : Form
    {
        private HelpProvider hpHelpProvider;

        private const string HELP_FILE_NAME = @"CenterPoint.chm";

        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        private System.ComponentModel.IContainer components;

        private CtrlCentralizedProductFilterRules ctrlCentralizedProductFilterRules;

        public FormCentralizedProductFilterRules(clsApplicationObject appObject, Icon appIcon)
        {
            // The control is built before InitializeComponent so that the layout code keeps this
            // instance; it falls back to the parameterless constructor only when the field is
            // still null.
            ctrlCentralizedProductFilterRules = new CtrlCentralizedProductFilterRules(appObject, appIcon);
            InitializeComponent();

            this.Icon = appIcon;

            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = FormCentralizedProductFilterRules.HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, FormCentralizedProductFilterRules.HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The hosted control's minimum size of 440 by 158 is set after ApplyResources, so it
        /// overrides any size stored in the resources.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ZALDETIA.AdministrativeUI.FormCentralizedProductFilterRules));
            if (this.ctrlCentralizedProductFilterRules == null)
            {
                this.ctrlCentralizedProductFilterRules = new CtrlCentralizedProductFilterRules();
            }
            this.SuspendLayout();
            // 
            // ctrlCentralizedProductFilterRules
            // 
            resources.ApplyResources(this.ctrlCentralizedProductFilterRules, "ctrlCentralizedProductFilterRules");
            this.ctrlCentralizedProductFilterRules.MinimumSize = new System.Drawing.Size(440, 158);
            this.ctrlCentralizedProductFilterRules.Name = "ctrlCentralizedProductFilterRules";
            // 
            // FormCentralizedProductFilterRules
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.ctrlCentralizedProductFilterRules);
            this.Name = "FormCentralizedProductFilterRules";
            ShowInTaskbar = false;
            this.ResumeLayout(false);

        }
    }
}
