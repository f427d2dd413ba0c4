/*
 * Hosts a print-header editing control and prepares the headers it shows. Initialize must run
 * before the form is shown: it builds the list of users the logged-in user controls, with that
 * user first, and passes it to the control. It then loads the user's headers, moves the default
 * flag to match an edited user's default, and merges in a caller-supplied header list. Submit
 * proceeds only once the control reports no unsaved items; in batch-print mode it saves the
 * headers through data access before closing with OK, otherwise the caller reads QuotePrintHeaders
 * after OK.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using ZALDETIA.UserManagement;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;

namespace ZALDETIA.GeneralUI
{
    public partial class FormQuotePrintHeader : Form
    {
        #region Members

        private clsApplicationObject m_oAppObject;

        private UserDataMgtList m_lControllableUsers;
        private clsUser m_CurrentUser;

        /// <summary>
        /// Set by Initialize; decides whether Submit saves the headers itself.
        /// </summary>
        private bool m_bBatchPrint = false;

        #region Properties

        /// <summary>
        /// After Initialize this is the merged list assigned at the end of that method, including
        /// any edits made in the control.
        /// </summary>
        public QuotePrintHeaderList QuotePrintHeaders
        {
            get
            {
                return this.ctlquotePrintHeader.QuotePrintHeaders;
            }
        }
        
        #endregion

        #region Constructors

        public FormQuotePrintHeader()
        {
            InitializeComponent();

            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            this.hpHelpProvider.SetShowHelp(this, true);
        }

        #endregion

        #region Overrides    

        public void Initialize(Icon CurrentIcon, clsApplicationObject AppObj, clsUser CurrentUser, UserDataMgt CurrentEditUser, bool bReadOnly, bool bBatchPrint, QuotePrintHeaderList CurrentUserHeaderList)
        {
            this.Icon = CurrentIcon;
            m_oAppObject = AppObj;
            m_CurrentUser = CurrentUser;
            m_bBatchPrint = bBatchPrint;            

            // Get the list of users details the logged in user is able to control
            
            IUserManagementDataAccess dao = ClassLibrary.CreateDataAccess(m_oAppObject.AppConfig, m_CurrentUser);
            // The first entry GetUserInfo returns is inserted at index 0, so the logged-in user
            // heads the controllable list.
            UserDataMgt myself = dao.GetUserInfo(m_CurrentUser.UserID)[0];
            m_lControllableUsers = dao.GetUsersCorrespondingTo(m_CurrentUser.UserID, m_CurrentUser.Manufacturer);
            m_lControllableUsers.Insert(0, myself);

            // The control is set up before its header list is assigned at the end of this method.
            this.ctlquotePrintHeader.Initialize(CurrentIcon, m_oAppObject, m_lControllableUsers, m_CurrentUser, CurrentEditUser, bReadOnly, m_bBatchPrint);

            QuotePrintHeaderList lUserHeaders = dao.GetQuotePrintHeaders(m_CurrentUser.UserID, false);
            // Every Default flag is cleared, then only the header whose ID matches the edited
            // user's default is marked. If the edited user has no default, or its ID is not in
            // this list, no header stays default.
            if (CurrentEditUser != null)
            {
                QuotePrintHeaderList LoginUserlUserHeaders = dao.GetQuotePrintHeaders(CurrentEditUser.UserID, true);
                QuotePrintHeader oDefaultHeader = LoginUserlUserHeaders.Find(delegate(QuotePrintHeader euh) { return euh.Default; });
                
                lUserHeaders.ForEach(delegate(QuotePrintHeader cuh) { cuh.Default = false; });
                if (oDefaultHeader != null)
                {
                    QuotePrintHeader oMyHeader = lUserHeaders.Find(delegate(QuotePrintHeader cuh) {return cuh.QuotePrintHeaderID == oDefaultHeader.QuotePrintHeaderID; });
                    if (oMyHeader != null)
                        oMyHeader.Default = true;
                }
            }

            //Current user might all assigned the current user to different print headers. This header list needs to combine 
            if (CurrentUserHeaderList != null)
            {
                // A header whose ID is absent is appended as is; an existing one takes the
                // caller's real name, logo and logo ID.
                foreach (QuotePrintHeader oHeader in CurrentUserHeaderList)
                {
                    if (!lUserHeaders.Exists(delegate (QuotePrintHeader cu) { return cu.QuotePrintHeaderID == oHeader.QuotePrintHeaderID; }))
                        lUserHeaders.Add(oHeader);
                    else
                    {
                        QuotePrintHeader oMyHeader = lUserHeaders.Find(delegate (QuotePrintHeader cu) { return cu.QuotePrintHeaderID == oHeader.QuotePrintHeaderID; });
                        oMyHeader.RealName = oHeader.RealName;
                        oMyHeader.Logo = oHeader.Logo;
                        oMyHeader.LogoID = oHeader.LogoID;
                    }

                    // This finds either the existing header or the one just appended, so related
                    // user IDs are unioned without duplicates. For an appended header it is the
                    // same object, so the loop adds nothing.
                    QuotePrintHeader oMyHeader2 = lUserHeaders.Find(delegate (QuotePrintHeader cu) { return cu.QuotePrintHeaderID == oHeader.QuotePrintHeaderID; });

                    if (oMyHeader2 != null)
                    {
                        foreach (Guid g in oHeader.RelatedUsers)
                        {
                            if (!oMyHeader2.RelatedUsers.Contains(g))
                                oMyHeader2.RelatedUsers.Add(g);
                        }
                    }
                }
            }

            // Assigned last so the control receives the fully merged list.
            this.ctlquotePrintHeader.QuotePrintHeaders = lUserHeaders;
        }

        #endregion

        #region Events

        /// <summary>
        /// Closing a modal dialog this way leaves DialogResult as Cancel.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Close the form.
            this.Close();
        }

        private void btnSubmit_Click(object sender, EventArgs e)
        {
            // When CheckUnsavedItem returns false the dialog stays open.
            if (this.ctlquotePrintHeader.CheckUnsavedItem())
            {
                if (m_bBatchPrint)
                {
                    // A new data access object is created here because the one in Initialize is
                    // local to that method.
                    IUserManagementDataAccess dao = ClassLibrary.CreateDataAccess(m_oAppObject.AppConfig, m_CurrentUser);
                    dao.SaveQuotePrintHeaders(this.ctlquotePrintHeader.QuotePrintHeaders);
                }

                this.DialogResult = DialogResult.OK;
                this.Close();
            }
        }

        #endregion
        #endregion
    }
}
