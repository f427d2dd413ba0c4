/*
 * Shows a dialog holding an editable description, titled by whether a new line is being made, and
 * hands the edited text back through a read-only property once the dialog closes. The constructor
 * wires F1 help to a topic in the help file, then sets the icon, title and starting text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

using ZALDETIA.CenterpointUI;

namespace ZALDETIA.CenterpointUI
{
/// <summary>
/// Summary description for FormMakeServicedByManFacturer.
/// </summary>
    public partial class FormMakeServicedByManufacturer : System.Windows.Forms.Form
    {
        #region help provider
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME	= "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        #endregion

        public FormMakeServicedByManufacturer(Icon Icon, string Description, bool NewLine)
		{
			InitializeComponent();

            #region help provider
            this.hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;

            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;

            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);

            hpHelpProvider.SetHelpNavigator(this,HelpNavigator.Topic);

            hpHelpProvider.SetShowHelp(this, true);

            #endregion

            this.Icon     = Icon;

            // True gives "Make Serviced by Manufacturer" and false gives "Serviced by
            // Manufacturer".
            this.Text     = (NewLine == true) ? "Make Serviced by Manufacturer" : "Serviced by Manufacturer";

            rtxtDescription.Text = Description;

            // Size here is the size after InitializeComponent applied its resources, so the user
            // cannot shrink the dialog below its designed size.
            this.MinimumSize = this.Size;
		}

        /// <summary>
        /// Reads the rich text box directly, so it includes any edits the user made before closing.
        /// </summary>
        public string ManufacturerServiceDescription
        {
            get
            {
                return rtxtDescription.Text;
            }
        }

        private void butOK_Click(object sender, System.EventArgs e)
        {
            // Setting OK before Close tells the caller to read ManufacturerServiceDescription.
            this.DialogResult = DialogResult.OK;
            Close();
        }
    }
}
