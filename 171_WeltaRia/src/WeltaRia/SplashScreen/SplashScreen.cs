using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
 
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.Errorhandler;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;
using ZALDETIA.UserManagement;

using WeltaRia.ProgrammingPoints;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.CustomUIFramework;
using ZALDETIA.CustomUIFramework.Regions;

namespace WeltaRia.SplashScreen {
    /// <summary>
    /// Summary description for Splash.
    /// This is an update to the original Paradigm bootup screen.
    /// </summary>
    public class SplashScreen : Form {
        
        #region Constructor
        /// <summary>
        /// Default Constructor
        /// </summary>
        private SplashScreen() {
        }

        /// <summary>
        /// Launch constructor (old code-path).
        /// </summary>
        /// <param name="appobj"></param>
        /// <param name="oIcon"></param>
        /// <param name="bLogoff"></param>
        /// <param name="SkipAutoLoaderDueToTerminalServices"></param>
        /// <param name="Appl"></param>
        /// <param name="BackgroundSyncSupported"></param>
        public SplashScreen(ZALDETIA.ApplicationObject.clsApplicationObject appobj, Icon oIcon, bool bLogoff,
                            bool SkipAutoLoaderDueToTerminalServices, AuthApplications Appl, AProgrammingPoints programmingPoints,
                            bool BackgroundSyncSupported) {

            // Both constructors must build the controls before Initialize runs, since it wires
            // events on authControl1 and sets pictureBox1.
            InitializeComponent();

            // Modify help file name, help file topic and initialize the help provider here.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Check to see if programming point exists
            m_oProgrammingPoints = programmingPoints;

            // Set if we support the background sync or not
            m_bBackgroundSyncSupported = BackgroundSyncSupported;

            // Initialize the default startup forms
            // Note this is a migration until we pass the app object into the initialize

            Initialize(appobj.AppConfig, oIcon,
                    bLogoff, SkipAutoLoaderDueToTerminalServices, Appl, appobj.RemoteDataAccess, appobj);

            // Launch Custom Region
            if (m_oProgrammingPoints != null) {
                // Only get the custom region if we are running on a custom UI framework.
                ABootstrapper customUIFramework = m_oProgrammingPoints.GetCustomUIFrameworkInstance();
                if (customUIFramework != null) {
                    // pnlCustom is filled only when the programming points provide a custom UI
                    // bootstrapper; the constructor that takes a config never loads it.
                    m_oCustomRegion = customUIFramework.LoadCustomRegion(pnlCustom, "pnlCustomSplash", null);
                }
            }
        }

        #region Auto Login Event Handlers
        /// <summary>
        /// Shown event handler to be used with the autologin outside of the splash.ShowDialog() (called after form is shown) 
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SplashScreen_Shown(object sender, EventArgs e)
        {
            // The form is painted before DoLogin blocks on the modal progress dialog, so the
            // splash does not show up empty while the login runs.
            this.Refresh();

            // Perform auto login if enabled
            if (bNeedAutoLogin)
            {
                // Cleared before logging in so that a second Shown event, or a re-entry while
                // DoLogin is running, cannot start a second automatic login.
                bNeedAutoLogin = false;

                // Do the login and time it
                DateTime dtStart = System.DateTime.Now;
                DoLogin();
                DateTime dtEnd = System.DateTime.Now;

                // If the logger exists then write out the startup time
                if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    // The fourth argument is false here and true in On_Login; that flag is the
                    // only thing that tells an automatic login apart from a manual one in the
                    // timing record.
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(dtStart, dtEnd, TimedInfoOperation.Login, false, ZALDETIA.CommonLibrary.ConfiguratorTypes.SystemLogin, false);
                }
            }
        }
        #endregion

        /// <summary>
        /// Launch Constructor now passing in application object rather than config. (Preferred method)
        /// </summary>
        /// <param name="config">Application Config</param>
        /// <param name="appIcon">Application Icon</param>
        /// <param name="loggedOff">Did the user log off.</param>
        /// <param name="skipAutoLoaderDueToTerminalServices">Are we skipping the autoloader</param>
        /// <param name="appl">Enumeration Type of the application we are running</param>
        /// <param name="appObject">New ApplicationObject</param>
        public SplashScreen(ILoginConfiguration config, Icon appIcon, bool loggedOff,
                            bool skipAutoLoaderDueToTerminalServices, AuthApplications appl, clsApplicationObject appObject) {

            InitializeComponent();

            // Modify help file name, help file topic and initialize the help provider here.
            this.hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            // Initialize the default startup forms
            Initialize(config, appIcon,
                    loggedOff, skipAutoLoaderDueToTerminalServices, appl, null, appObject);
        }

        /// <summary>
        /// Initialize the splash screen with all resources
        /// </summary>
        /// <param name="Config"></param>
        /// <param name="oIcon"></param>
        /// <param name="bLogoff"></param>
        /// <param name="SkipAutoLoaderDueToTerminalServices"></param>
        /// <param name="Appl"></param>
        /// <param name="RDA"></param>
        /// <param name="appObject"></param>
        private void Initialize(ILoginConfiguration Config, Icon oIcon, bool bLogoff,
                                bool SkipAutoLoaderDueToTerminalServices, AuthApplications Appl, IRemoteDataAccess RDA, clsApplicationObject appObject) {

            //if there is no app object now, then there was a big issue, so we throw an exception
            if (appObject == null)
            {
                // Every constructor reaches this check, so appObject, its User and its
                // LocalDataAccess are required for the form to exist at all.
                throw new ArgumentNullException("appObject is now required for all uses of the splash screen");
            }

            //if there is no useObject on the app object, then there was a big issue, so we throw an exception
            if (appObject.User == null)
            {
                throw new ArgumentNullException("appObject.User is now required for all uses of the splash screen");
            }

            //if there is no local data access on the app object, then there was a big issue, so we throw an exception
            if (appObject.LocalDataAccess == null)
            {
                throw new ArgumentNullException("appObject.LocalDataAccess is now required for all uses of the splash screen");
            }

            //set the internal in the object
            m_oAppObj = appObject;

            // declare event handler here since both constructors go through this method
            this.Shown += new EventHandler(SplashScreen_Shown);


            // Save the incoming parameters
            m_SkipAutoLoaderDueToTerminalServices = SkipAutoLoaderDueToTerminalServices;
            m_eAppl = Appl;
            this.oUser = appObject.User;
            this.appConfig = Config;
            this.m_RDA = RDA;

      try {
        // A missing or unreadable splash image is ignored, and the designer's placeholder image
        // stays in place.
        this.pictureBox1.Image = FENMEROEncryptedHelper.LoadImage( appConfig.SplashImage );
      }
      catch {
        // do nothing - doesn't matter, only placeholder icon will show up
      }

            // Add login handler after New data has been set
            authControl1.Login += new EventHandler(this.On_Login);
            authControl1.Cancel += new EventHandler(this.On_LoginCancel);
            authControl1.ForgotPassword += new EventHandler(this.On_ForgotPassword);

            // Set the window management values
            this.Icon = oIcon;
            this.bLogOffApplcation = bLogoff;
            this.bDisableLocalLogin = false;

            // Create new empty Error
            m_oError = new System.Exception();

            // Create the proxy settings object
            this.oProxy = new clsProxySettings();

            // Check for manufacturer to disable the local mode
            switch (m_eAppl) {
                // For PM3 a null config leaves local login enabled; otherwise local login is off
                // for manufacturer users or when the config hides it. ADT always allows local
                // login, and every other application disables it.
                case AuthApplications.PM3:
                    if (appConfig != null) {
                        bDisableLocalLogin = oUser.Manufacturer || appConfig.ShowLocalLogin == false;
                    }
                    break;
                case AuthApplications.ADT:
                    bDisableLocalLogin = false;
                    break;
                default:
                    bDisableLocalLogin = true;
                    break;
            }

            // Disable the local mode
            if (bDisableLocalLogin == true) {
                authControl1.DisableLocalMode();
            }

            // Check for Manufacturer to disable the FENMERO Logo
            if (appConfig != null && appConfig.HideFENMEROLogo) {
                authControl1.HideFENMEROLogo();
            }

            // See if we need to launch the Remote Data Access
            if (m_RDA == null) {
                // The constructor that takes a config passes a null RDA, so one is created here
                // from the config and user.
                m_RDA = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(appConfig, oUser);
            }

            /* 
             * Disable "Forgot Password" links on forms where password expiration is disabled.
             */
            // Dont show the forgot password link if the change password option is hidden, or if the expired password feature is being turned off.
            authControl1.ShowForgotPasswordLink = appConfig != null && !appConfig.HideChangePasswordOption && appConfig.AllowChangeExpiredPassword;

        }

        #endregion

        private AuthApplications m_eAppl;

        #region IDisposable
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // unbind events
                this.Shown -= new EventHandler(SplashScreen_Shown);
                this.authControl1.Login -= new EventHandler(this.On_Login);
                this.authControl1.Cancel -= new EventHandler(this.On_LoginCancel);
                this.authControl1.ForgotPassword -= new EventHandler(this.On_ForgotPassword);

                if(components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Determine if we can run a background sync.
        /// </summary>
        public bool AllowBackgroundAutoloader
        {
            get;
            set;
        }

        /// <summary>
        /// Status for logging off the application
        /// </summary>
        public bool LogOffApplication {
            get { return this.bLogOffApplcation; }
            set { bLogOffApplcation = value; }
        }

        /// <summary>
        /// Boolean value to determine if we are skipping the sync.
        /// This is a seperate login place when Remote Login is used. Skips the sync existing during the login.
        /// </summary>
        public bool SkipSync {
            get { return m_bSkipSync; }
            set { m_bSkipSync = value; }
        }

        /// <summary>
        /// Set the title of the window
        /// </summary>
        public string SetTitleBar {
            set { this.Text = value; }
        }

        /// <summary>
        /// Disable AutoLoaderOnLogin.
        /// </summary>
        /// <param name="Status">True or false status.</param>
        public void ShowUseRemotingServer(bool Status) {
            authControl1.ShowUseRemotingServer(Status);
        }

        /// <summary>
        /// True if Remoting server is going to be user for login
        /// </summary>
        public bool UseRemotingServer {
            get { return authControl1.UseRemotingServer; }
        }

        /// <summary>
        /// if CustomDBUpdate determines if custom db scripts ran in the local sync.
        /// </summary>
        public bool CustomDBUpdate {
            get { return m_bCustomDBUpdate; }
        }

        /// <summary>
        /// the sync options that were used in the InitialLocalSynchronizationProcess
        /// </summary>
        public LocalSynchronizationThreadOptions LocalSyncThreadOptions {
            get;
            private set;
        }

        #endregion

      #region Public Methods

      public void AutoLogin( string UserName, string Password, bool LocalMode ) {
            AutoLogin( UserName, Password, null, null, LocalMode );
        }

        public void AutoLogin( string UserName, string Password ) {
            AutoLogin( UserName, Password, false );
        }

        /// <summary>
        /// Credentials in plain text take priority; the salt and hash pair is used only when the
        /// password is null. If neither is complete, nothing is set and Shown does not log in.
        /// </summary>
        public void AutoLogin( string UserName, string Password, byte[] Salt, byte[] HashedPassword, bool LocalMode ) {
            if ( UserName != null && Password != null ) {
                //If username and password filled in correctly.
                if ( UserName != null && Password != null ) {
                    authControl1.UserName = UserName;
                    authControl1.Password = Password;
                    authControl1.LocalMode = LocalMode;
                    bNeedAutoLogin = true;
                }
            }

                // If salt and hashedpassword are given, set them and call login
            else if ( UserName != null && Salt != null && HashedPassword != null ) {
                authControl1.UserName = UserName;
                authControl1.Salt = Salt;
                authControl1.HashedPassword = HashedPassword;
                authControl1.LocalMode = LocalMode;
                bNeedAutoLogin = true;
            }
        }
        #endregion

        #region Windows form generated code
        /// <summary>
        /// This method is required for Windows Form Designer support.
        /// Do not change the content of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( SplashScreen ) );
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.contextMenu1 = new System.Windows.Forms.ContextMenu();
            this.miMachineInfo = new System.Windows.Forms.MenuItem();
            this.pnlCustom = new System.Windows.Forms.Panel();
            this.authControl1 = new ZALDETIA.Authenticate.AuthControlWPF();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // pictureBox1
            // 
            this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources( this.pictureBox1, "pictureBox1" );
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            this.pictureBox1.MouseDown += new System.Windows.Forms.MouseEventHandler( this.OnMouseDown );
            // 
            // contextMenu1
            // 
            this.contextMenu1.MenuItems.AddRange( new System.Windows.Forms.MenuItem[] {
            this.miMachineInfo} );
            this.contextMenu1.Popup += new System.EventHandler( this.contextMenu1_Popup );
            // 
            // miMachineInfo
            // 
            this.miMachineInfo.Index = 0;
            resources.ApplyResources( this.miMachineInfo, "miMachineInfo" );
            this.miMachineInfo.Click += new System.EventHandler( this.miMachineInfo_Click );
            // 
            // pnlCustom
            // 
            resources.ApplyResources( this.pnlCustom, "pnlCustom" );
            this.pnlCustom.Name = "pnlCustom";
            // 
            // authControl1
            // 
            resources.ApplyResources( this.authControl1, "authControl1" );
            this.authControl1.EnableCancel = true;
            this.authControl1.LocalMode = false;
            this.authControl1.Name = "authControl1";
            this.authControl1.Password = null;
            this.authControl1.ShowForgotPasswordLink = true;
            this.authControl1.UseRemotingServer = false;
            this.authControl1.UserName = null;
            // 
            // SplashScreen
            // 
            resources.ApplyResources( this, "$this" );
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add( this.authControl1 );
            this.Controls.Add( this.pnlCustom );
            this.Controls.Add( this.pictureBox1 );
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SplashScreen";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Activated += new System.EventHandler( this.SplashScreen_Activated );
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout( false );
            this.PerformLayout();
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Login to the Paradigm Web Service for Authorization.
        /// </summary>
        /// <returns></returns>
        private LoginState DoLogin() {

            // Reset before the retry loop so a cancelled progress dialog or an unexpected exit
            // leaves the stored state at LoginFail rather than a result from an earlier attempt.
            t_eLS = LoginState.LoginFail;
            bool bRepeatLogin = false;
            SplashBusinessLogic bizLogic;

            // Runs one login attempt per pass; only the PasswordExpired branch sets bRepeatLogin,
            // either after a successful password change or to retry with the support user's own
            // credentials.
            do
            {
                bRepeatLogin = false;
                ZALDETIAThreadBox2 oThreadBox = null;

                // A new business-logic object is built for every attempt, so results such as
                // NetworkFailed, Error and LocalSyncThreadOptions always describe the latest
                // attempt only.
                bizLogic = new SplashBusinessLogic(this.m_RDA, this.appConfig, this.bLogOffApplcation,
                                                this.m_SkipAutoLoaderDueToTerminalServices, this.m_eAppl,
                                                true, this.SkipSync, this.authControl1, String.Empty, string.Empty, false, string.Empty, this.oProxy, bDisableLocalLogin, m_bBackgroundSyncSupported, m_oAppObj,
                                                m_oProgrammingPoints);

                //Start the Logging progress window for login
                oThreadBox = new ZALDETIAThreadBox2(SplashResources.Strings.AuthorizingUserNameMsg, SplashResources.Strings.Login);
                // The login runs on a pool thread while the progress dialog blocks here modally;
                // the worker receives the dialog so it can close it when finished.
                System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(bizLogic.LoginThread), oThreadBox);
                oThreadBox.ResizeForm(new Size(400, 400));
                oThreadBox.ShowDialog();
                // This is set after ShowDialog has already returned, so it has no effect on where
                // the dialog appeared.
                oThreadBox.StartPosition = FormStartPosition.CenterParent;

                // A cancelled progress dialog returns straight away, so none of the business-logic
                // results are copied and the network connectivity prompt below is skipped.
                if (oThreadBox.DialogResult == DialogResult.Cancel)
                {
                    return LoginState.LoginFail;
                }

                // These results are copied before the switch so callers can read CustomDBUpdate
                // and LocalSyncThreadOptions even when the login did not pass.
                t_eLS = bizLogic.ReturnLoginState;
                m_oError = bizLogic.Error;
                t_bPasswordAboutToExpire = bizLogic.PasswordAboutToExpire;
                m_bCustomDBUpdate = bizLogic.CustomDBUpdate;
                LocalSyncThreadOptions = bizLogic.LocalSyncThreadOptions;
                string incompatibleVersionMessage;
                switch (t_eLS)
                {
                    case LoginState.LoginPass:
                        if (t_bPasswordAboutToExpire) DisplayPasswordAboutToExpire();
                        // The user object reports local mode although the control asked for server
                        // mode, meaning the server login failed and local mode was used instead;
                        // the user is told before the window closes.
                        if (oUser.LocalMode == true && oUser.LocalMode != authControl1.LocalMode)
                            oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.ServerLoginFailedMsg, SplashResources.Strings.ServerLoginFailed);
                        // The caller's ShowDialog result encodes the outcome: OK for LoginPass, Abort
                        // for Cancel, No for Retry, and Cancel from the cancel button.
                        this.DialogResult = DialogResult.OK;

                        Close();

                        return t_eLS;
                    case LoginState.LoginFail:
                        oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.InvalidUserNameError, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.Cancel:
                        this.DialogResult = DialogResult.Abort;

                        Close();

                        return t_eLS;
                    case LoginState.Retry:
                        this.DialogResult = DialogResult.No;

                        Close();

                        return t_eLS;
                    case LoginState.MirrorConnectFailure:
                        if (bizLogic.NetworkFailed)
                        {
                            oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.InvalidUserOrRemoteLoginError, SplashResources.Strings.AccessDenied);
                        }
                        else
                            oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.InvalidUserNameError, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.AlreadyLoggedIn:
                        oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.AlreadyLoggedInMsg, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.LastLoginTooOld:
                        oThreadBox.ShowMessageAboveMe(this, string.Format(SplashResources.Strings.LastLoginTooOldMsg, this.appConfig.LastLoginDayLimit.ToString()),
                                                  SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.ServerTimeSyncIssue:
                        oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.ServerTimeSyncIssueMsg, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.NeverLoggedIn:
                        oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.NeverLoggedInMsg, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.NoClients:
                        oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.NoClientsMsg, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.NetworkProblems:
                        oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.NetworkProblemsMsg, SplashResources.Strings.AccessDenied);
                        break;
                    // This catches every state without its own case; a non-empty error message
                    // gets the full error dialog, otherwise a generic message is shown. The form
                    // stays open so the user can try again.
                    default:
                        if (m_oError.Message != "")
                        {
                            DisplayErrorHandler(m_oError);
                        }
                        else
                            oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.UnhandledExceptionError, SplashResources.Strings.SystemError);
                        break;
                    case LoginState.PasswordExpired:

                        // The same config test decides whether the forgot-password link is shown
                        // in Initialize and is checked again in On_ForgotPassword.
                        if (!appConfig.HideChangePasswordOption && appConfig.AllowChangeExpiredPassword)
                        {
                            DisplayChangePasswordForm(ref bRepeatLogin);
                        }
                        else if (oUser.ImpersonatedSession)
                        {
                            // tell user about password expiration, reset login controls for the user name for a regular login
                            oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.SupportUserPasswordExpired, SplashResources.Strings.SupportSessionFail);
                            // In a support session the stored support-user credentials replace the
                            // impersonated ones in both the user object and the control, so the
                            // repeated pass logs in as the support user.
                            oUser.UserName = oUser.SupportUserName;
                            oUser.Password = oUser.SupportUserPassword;
                            oUser.Salt = oUser.SupportUserSalt;
                            oUser.HashedPassword = oUser.SupportUserHashedPassword;
                            authControl1.UserName = oUser.UserName;
                            authControl1.Password = oUser.Password;
                            authControl1.Salt = oUser.Salt;
                            authControl1.HashedPassword = oUser.HashedPassword;
                            // bRepeatLogin is always false at this point, so the toggle sets it to
                            // true and the loop runs once more.
                            bRepeatLogin = !bRepeatLogin;
                        }
                        else
                        {
                            oThreadBox.ShowMessageAboveMe(this, appConfig.PasswordExpiredMessage, SplashResources.Strings.AccessDenied);
                        }
                        break;
                    case LoginState.ForcedLocalLogin:
                        if (!authControl1.LocalMode)
                            oThreadBox.ShowMessageAboveMe(this, SplashResources.Strings.ForcedLocalLoginMsg, SplashResources.Strings.LoginFailed);
                        break;
                    case LoginState.IncompatibleVersion:
                        incompatibleVersionMessage = SplashBusinessLogic.BuildIncompatibleVersionMessage();

                        oThreadBox.ShowMessageAboveMe(this, incompatibleVersionMessage, SplashResources.Strings.AccessDenied);
                        break;
                    case LoginState.LocalDatabaseCorrupt:
                        string corruptedSDFMessage;

                        if (!string.IsNullOrEmpty(m_oAppObj.AppConfig.SDFCorruptionHandlingMessage))
                        {
                            corruptedSDFMessage = m_oAppObj.AppConfig.SDFCorruptionHandlingMessage;
                        }
                        else
                        {
                            corruptedSDFMessage = SplashResources.Strings.UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator;
                        }

                        oThreadBox.ShowMessageAboveMe(this, corruptedSDFMessage, SplashResources.Strings.AccessDenied);
                        break;
                }

                // Cleared after each pass, so a repeated attempt never runs as an impersonated
                // session again.
                oUser.ImpersonatedSession = false;

            } while (bRepeatLogin == true);

            // bizLogic here belongs to the last attempt; a network failure offers the connectivity
            // tests using the credentials still held in the control.
            if (bizLogic.NetworkFailed == true)
            {
                // The null check on m_oAppObj never triggers, because Initialize throws when it is
                // null.
                String applicationName = m_oAppObj == null ? String.Empty : m_oAppObj.AppConfig.ApplicationName;
                string userName = authControl1.UserName;
                string password = authControl1.Password;
                FENMEROConnectivityTestsLauncher.TryPromptToRunTests(applicationName, userName, password, true);
            }

            return t_eLS;
        }
        /// <summary>
        /// Display the error popup
        /// </summary>
        /// <param name="Exception"></param>
        private void DisplayErrorHandler(Exception Exception) {

            using(ErrorHandler err = new ErrorHandler(Exception)) {
                err.ShowDialog();
            }
        }
        /// <summary>
        /// Launch the change password form
        /// </summary>
        /// <param name="bRepeatLogin"></param>
        private void DisplayChangePasswordForm(ref bool bRepeatLogin) {
            // The result is passed as a ref so that the retry is requested only when the user
            // confirms the change. The new password is then placed in the control so the next pass
            // uses it.
            using(ChangePassword oChangePass = new ChangePassword(oUser.UserID, (clsApplicationConfiguration)appConfig, oUser, true, m_oProgrammingPoints, false)) {
                if(oChangePass.ShowDialog() == DialogResult.OK) {
                    bRepeatLogin = true;
                    authControl1.Password = oChangePass.Password;
                }
            }
        }

        private void DisplayPasswordAboutToExpire() {
            // This works in whole days from midnight today; for example, an expiry three days away
            // at noon gives Days = 3, and a value of 1 chooses the singular word.
            TimeSpan daysTillExpire = oUser.PasswordExpirationDate - DateTime.Today;
            string days = SplashResources.Strings.Days;
            if(daysTillExpire.Days == 1) {
                days = SplashResources.Strings.Day;
            }

            // The count comes before the localized word with no separator, and the result fills
            // the config message's format placeholder.
            days = daysTillExpire.Days.ToString() + days;
            ZALDETIABox.Show(
                String.Format(appConfig.PasswordExpirationApproachingMessage, days),
                SplashResources.Strings.LoginSucceeded,
                MessageBoxButtons.OK);

        }
        /// <summary>
        /// Handle when the user clicks the login button
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void On_Login(object sender, EventArgs e) {
        
            // Do the login and time it
            DateTime dtStart = System.DateTime.Now;
            DoLogin();
            DateTime dtEnd = System.DateTime.Now;

            // If the logger exists then write out the startup time
            if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(dtStart, dtEnd, TimedInfoOperation.Login, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.SystemLogin, false);
            }
        }
        /// <summary>
        /// Login cancel canceled
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void On_LoginCancel(object sender, EventArgs e) {

            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
        /// <summary>
        /// Handle Mouse down event for the puase dialog
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnMouseDown(object sender, MouseEventArgs e) {
            Control oCtrl = (Control)sender;
            if(e.Button == MouseButtons.Right) {
                // The click position is relative to the picture box and is shifted by its offset,
                // because the menu is shown relative to the form.
                System.Drawing.Point oClick = new System.Drawing.Point(e.X + oCtrl.Left, e.Y + oCtrl.Top);
                contextMenu1.Show(this, oClick);
            }
        }
        /// <summary>
        /// Handle Machine Info
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void miMachineInfo_Click(object sender, EventArgs e) {
            MachineInfo oDlg = new MachineInfo();
            oDlg.ShowDialog(this);
        }
        /// <summary>
        /// Handle the context menu
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void contextMenu1_Popup(object sender, EventArgs e) {
            // The proxy settings are reloaded each time the menu opens, so a menu item sees the
            // current values.
            oProxy.LoadSettings();
        }
        /// <summary>
        /// Handle the forgot password link
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void On_ForgotPassword(object sender, EventArgs e) {
            // When a URL is configured, the browser is opened for it; otherwise the in-app reset
            // goes to the server, which requires both an RDA and a successful connection check.
            if (!appConfig.HideChangePasswordOption && appConfig.AllowChangeExpiredPassword)
            {
                if (!string.IsNullOrEmpty(appConfig.ForgotPasswordURL))
                {
                    System.Diagnostics.Process.Start(appConfig.ForgotPasswordURL);
                }
                else
                {
                    frmResetPasswordPrompt dlg = new frmResetPasswordPrompt();
                    if(dlg.ShowDialog() == DialogResult.OK)
                    {
                        // The value starts as an error code so that any path that never calls the
                        // server counts as a failure.
                        ReturnCodes eRetVal = ReturnCodes.ServerError;
                        if(m_RDA != null)
                        {
                            ZALDETIAThreadBox2 threadDlg = new ZALDETIAThreadBox2(SplashResources.Strings.CheckingServerConn, SplashResources.Strings.ServerConnection);
                            // The connection check runs off the UI thread, and its result comes
                            // back only through the dialog's DialogResult.
                            System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(this.CheckNetworkConnection), threadDlg);
                            threadDlg.ShowDialog();
                            if(threadDlg.DialogResult == DialogResult.OK)
                            {
                                eRetVal = m_RDA.ResetPassword(dlg.UserName, dlg.Email);

                                if(eRetVal == ReturnCodes.Success) //Test for success
                                    MessageBox.Show(SplashResources.Strings.YourPasswordHasSuccessfullyBeenResetPleaseCheckYourEmailForTheNewPassword,
                                                    SplashResources.Strings.ResetPassword);
                                else if((eRetVal == ReturnCodes.UserNotFound) || //Invalid user
                                        (eRetVal == ReturnCodes.EmailNotFound))//Invalid email
                                {
                                    MessageBox.Show(SplashResources.Strings.TheUserNameOrEmailAddressWasInvalid,
                                                    SplashResources.Strings.ResetPassword, MessageBoxButtons.OK,
                                                    MessageBoxIcon.Error);
                                }
                                else //some other error
                                {
                                    MessageBox.Show(SplashResources.Strings.ThereWasAnErrorAccessingTheRemoteServer,
                                                    SplashResources.Strings.ResetPassword, MessageBoxButtons.OK,
                                                    MessageBoxIcon.Error);
                                }
                            }
                        }//m_RDA isn't null
                    }//internal dialog returns ok
                }
            }
        }

        /// <summary>
        /// Check to see if we have a network connection.
        /// </summary>
        /// <param name="oThreadedDialog"></param>
        private void CheckNetworkConnection(object oThreadedDialog)
        {
            ZALDETIAThreadBox2 oDialog = oThreadedDialog as ZALDETIAThreadBox2;

            if (m_RDA.HaveServerConnection(appConfig.SecureService))
            {
                oDialog.DialogResult = DialogResult.OK;
            }
            else
            {
                // This runs on a pool thread, so the message box is not owned by the splash
                // window.
                MessageBox.Show(SplashResources.Strings.NoNetworkConnectionFound, SplashResources.Strings.ServerConnection);
                oDialog.DialogResult = DialogResult.No;
            }
        }

      /// <summary>
      /// Launch the threaded creation of the webservices from the app object.
      /// </summary>
      /// <param name="sender"></param>
      /// <param name="e"></param>
      private void SplashScreen_Activated(object sender, EventArgs e)
        {
            try
            {
                // The flag is set before the thread starts, so later Activated events never start
                // a second instantiation.
                if (!m_bWebServiceInstantiated && m_oAppObj != null && m_oAppObj.AppConfig != null)
                {
                    // Only instantiate webservices if we are not in retail mode.
                    // Instantiating the webservices calls checkconnectivity which makes us hang in retail.
                    if (!m_oAppObj.AppConfig.RunInRetailMode)
                    {
                        m_bWebServiceInstantiated = true;
                        System.Threading.Thread thread = new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(m_oAppObj.InstantiateRDAWebServices));
                        thread.Name = "InstantiateWebServicesThread";
                        thread.Start();
                    }
                }
            }
            catch { }
        }
        #endregion

        

        #region Private Members
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Logging_In_and_Updating/Logging_into_FENMERO_Paradigm_Applications.htm";
        private System.ComponentModel.Container components;
        private ILoginConfiguration appConfig;
        private bool m_bBackgroundSyncSupported;
        private clsUser oUser;
        private clsApplicationObject m_oAppObj;
        private clsProxySettings oProxy;
        private bool bDisableLocalLogin;
        private bool bNeedAutoLogin;
        private bool bLogOffApplcation;
        private IRemoteDataAccess m_RDA;
        private System.Windows.Forms.PictureBox pictureBox1;
        private ZALDETIA.Authenticate.AuthControlWPF authControl1;
        private System.Windows.Forms.ContextMenu contextMenu1;
        private System.Windows.Forms.MenuItem miMachineInfo;
        private System.Windows.Forms.Panel pnlCustom;
        
        // Set if we should skip the sync on login.
        private bool m_bSkipSync;

        private const float DOT_NET_1_POINT_0 = 1.0F;
        private const float DOT_NET_1_POINT_1 = 1.1F;
        private const float DOT_NET_2_POINT_0 = 2.0F;
        private const string DOT_NET_1_POINT_0_FOLDER = @"\Microsoft.NET\Framework\v1.0.3705\";
        private const string DOT_NET_1_POINT_1_FOLDER = @"\Microsoft.NET\Framework\v1.1.4322\";
        private const string DOT_NET_2_POINT_0_FOLDER = @"\Microsoft.NET\Framework\v2.0.50727\";

        System.Exception m_oError;
        bool m_SkipAutoLoaderDueToTerminalServices; // set to true to disable background loader use of trainloader
        bool m_bCustomDBUpdate;
        private bool m_bWebServiceInstantiated;
        private WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints;
        IRegionWrapper m_oCustomRegion;

        // Highest Login State returned from a login
        LoginState t_eLS ;
        // Bool that has the internal password about to expire
        bool t_bPasswordAboutToExpire;

        #endregion
   }
}
