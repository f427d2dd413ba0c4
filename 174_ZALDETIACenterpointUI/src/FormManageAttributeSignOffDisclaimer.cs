/*
 * Lets a user view, save and delete the attribute sign-off disclaimer text in one text box.
 * Initialize must be called after the constructor and before the form is shown, because it stores
 * the application object that every button handler reads. Each operation branches on
 * User.Manufacturer. Manufacturer users go through RemoteDataAccessSQL, which returns or takes the
 * text directly. Other users go through RemoteDataAccess, whose ReturnCodes result decides between
 * a success message and an error box.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CenterpointUI;
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
	/// <summary>
	/// Summary description for FormManageAttributeSignOffDisclaimer.
	/// </summary>
	public partial class FormManageAttributeSignOffDisclaimer : System.Windows.Forms.Form
	{
        #region help provider
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME	= "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Set_up_Attribute_Display_Sign_off_Disclaimers.htm";
        #endregion

        /// <summary>
        /// Null until Initialize runs, so the handlers depend on Initialize having been called
        /// first.
        /// </summary>
        clsApplicationObject m_oAppObject;

		public FormManageAttributeSignOffDisclaimer()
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
		}

		/// <summary>
		/// This needs to be called after the constructor
		/// </summary>
    public bool Initialize(clsApplicationObject appObject)
    {
        bool blnReturnValue = true;

        m_oAppObject = appObject;
        this.Icon = m_oAppObject.AppConfig.ApplicationIconActual;

        string strDisclaimer = null;
        // The SQL accessor returns the text as its result, while the other accessor fills an out
        // parameter and reports success through a return code.
        if (m_oAppObject.User.Manufacturer)
        {
            strDisclaimer = m_oAppObject.RemoteDataAccessSQL.GetAttributeSignOffDisclaimer();
        }
        else
        {
            WeltaRia.WebCommon.ReturnCodes emReturn = m_oAppObject.RemoteDataAccess.GetAttributeSignOffDisclaimer(out strDisclaimer);

            if (emReturn != ReturnCodes.Success)
            {
                MessageBox.Show(CenterpointUIResources.Strings.LoadDisclaimerFailMsg, CenterpointUIResources.Strings.LoadDisclaimerFailTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                // The error is reported here, but the text box is still assigned below.
                blnReturnValue = false;
            }
        }
        // Runs on both branches, so the box shows whatever text the chosen accessor produced.
        this.txtDisclaimer.Text = strDisclaimer;

        // False only when the non-manufacturer load returned a code other than Success.
        return blnReturnValue;
    }

    private void btnSave_Click(object sender, System.EventArgs e)
    {

        // The manufacturer path shows the success message straight after the call and returns
        // early, so the code-checked path below is only for other users.
        if (m_oAppObject.User.Manufacturer)
        {
            m_oAppObject.RemoteDataAccessSQL.SaveAttributeSignOffDisclaimer(txtDisclaimer.Text);
            MessageBox.Show(CenterpointUIResources.Strings.SaveDisclaimerSuccessMsg, CenterpointUIResources.Strings.SaveDisclaimerSuccessTitle);
            return;
        }

        if (m_oAppObject.RemoteDataAccess.SaveAttributeSignOffDisclaimer(txtDisclaimer.Text) == ReturnCodes.Success)
        {
            MessageBox.Show(CenterpointUIResources.Strings.SaveDisclaimerSuccessMsg, CenterpointUIResources.Strings.SaveDisclaimerSuccessTitle);
        }
        else
        {
            MessageBox.Show(CenterpointUIResources.Strings.SaveDisclaimerFailMsg, CenterpointUIResources.Strings.SaveDisclaimerFailTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
    }

    /// <summary>
    /// A confirmation prompt guards the delete, and answering No leaves both the stored text and
    /// the box unchanged.
    /// </summary>
    private void btnDelete_Click(object sender, System.EventArgs e)
    {
        //verify delete action:
        if (MessageBox.Show(CenterpointUIResources.Strings.ConfirmDisclaimerDeleteMsg, CenterpointUIResources.Strings.ConfirmDeleteTitle, MessageBoxButtons.YesNo) == DialogResult.Yes)
        {
            if (m_oAppObject.User.Manufacturer)
            {
                m_oAppObject.RemoteDataAccessSQL.DeleteAttributeSignOffDisclaimer();

                // The manufacturer path clears the box without showing a message.
                txtDisclaimer.Text = string.Empty;
                return;
            }
            
            if (m_oAppObject.RemoteDataAccess.DeleteAttributeSignOffDisclaimer() == ReturnCodes.Success)
            {
                MessageBox.Show(CenterpointUIResources.Strings.DeleteDisclaimerSuccessMsg, CenterpointUIResources.Strings.DeleteDisclaimerSuccessTitle);
                // The box is cleared only on Success, so after a failure the text stays visible
                // and the user can try again.
                txtDisclaimer.Text = string.Empty;
            }
            else
            {
                MessageBox.Show(CenterpointUIResources.Strings.DeleteDisclaimerFailMsg, CenterpointUIResources.Strings.DeleteDisclaimerFailTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
	}
}
