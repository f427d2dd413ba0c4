/*
 * Shows the current license text for the given application object in a read-only box, with the
 * application's icon and a help topic. OK closes the dialog.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;

namespace WeltaRia.VersionInfo
{
    public partial class FormEULA : Form
    {
        const string HELP_FILE_NAME = "CenterPoint.chm";
        const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";

        HelpProvider hpHelpProvider;

        public FormEULA(clsApplicationObject appObj)
        {
            InitializeComponent();

            //initialize help provider
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = appObj.AppConfig.ApplicationIconActual;

            // The text is fetched once, at construction. It is not refreshed while the dialog is
            // open.
            this.txtEULA.Text = EULA.GetCurrentEULAText(appObj);

        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Closing ends ShowDialog for the caller, which disposes the form.
            this.Close();
        }

    }
}
