/*
 * Dialog that collects a voice authorization code. Accept returns OK and Cancel returns Cancel
 * through their DialogResult settings, and the caller reads AuthorizationCode after an OK. F1 help
 * is wired to a fixed topic in a help file.
 */
using System;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.QuickBooksMerchantServicesIntegration
{
    public partial class FormVoiceAuthorization : Form
    {
        public FormVoiceAuthorization()
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Accept starts disabled, and the text handler keeps it enabled only while the box is
            // non-empty.
            this.btnAccept.Enabled = false;
        }

        public string AuthorizationCode
        {
            get
            {
                return txtAuthCode.Text;
            }
        }

        private void txtAuthCode_TextChanged(object sender, EventArgs e)
        {
            if (string.IsNullOrEmpty(this.txtAuthCode.Text))
            {
                this.btnAccept.Enabled = false;
            }
            else
            {
                this.btnAccept.Enabled = true;
            }
        }
    }
}
