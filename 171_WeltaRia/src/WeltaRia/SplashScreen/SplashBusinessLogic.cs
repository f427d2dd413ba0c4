/*
 * Runs a login on a worker thread behind the splash dialog. Credentials, configuration and the
 * shared application object are fixed in the constructor. The public skip flags and
 * AllowBackgroundAutoloader must be set before LoginThread starts. LoginThread builds a
 * clsAuthenticate and moves a single LoginState field through successive steps, each gated on that
 * state still being LoginPass. Progress text goes to a ZALDETIAThreadBox2 through delegates
 * marshalled onto its UI thread. Once the thread ends, callers read the outcome through
 * ReturnLoginState, Error, NetworkFailed, PasswordAboutToExpire, CustomDBUpdate and
 * LocalSyncThreadOptions.
 */
using System;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.RemoteDataAccess;
using FENMERO.UnitConfigurationDataAccess;
using ZALDETIA.Authenticate;
using ZALDETIA.User;
using WeltaRia.WebCommon;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderMgr;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.Versioning;

namespace WeltaRia.SplashScreen
{
    /// <summary>
    /// Runs the login, update check and synchronization steps behind the splash screen.
    /// </summary>
    public class SplashBusinessLogic
    {
        /// <summary>
        /// The login state that LoginThread rewrites after each step. Later steps test it for
        /// LoginPass before running, so any other value set earlier makes them skip.
        /// </summary>
        private ZALDETIA.CommonLibrary.LoginState t_eLS;
        private bool t_bPasswordAboutToExpire;

        /// <summary>
        /// The application object's own user instance, not a copy. LoginThread resets it and
        /// overwrites its credentials, so changes are visible through appObject.User.
        /// </summary>
        private ZALDETIA.User.clsUser oUser;
        private ZALDETIA.Authenticate.clsAuthenticate authenticate;

        private clsDataAccess m_LDA;
        private IRemoteDataAccess m_RDA;
        private ILoginConfiguration appConfig;

        private bool bLogOffApplcation;
        private bool bDisableLocalLogin;
        private AuthApplications m_eAppl;
        private bool m_SkipAutoLoaderDueToTerminalServices;
        private bool m_bShowUI;
        private String m_rootDirectory;

        private bool m_bCustomDBUpdate;

        private bool m_bSkipSync;

        private System.Exception m_oError;

        private IAuthControl authControl1;
        private String m_sUsername;
        private String m_sPassword;
        private bool m_bLocalMode;
        /// <summary>
        /// The salt and hash are captured from oUser at construction, before LoginThread calls
        /// oUser.Reset. They are written back to the user only when no auth control was passed.
        /// </summary>
        private byte[] m_btSalt;
        private byte[] m_btHashedPassword;
        private clsProxySettings oProxy;
        /// <summary>
        /// These four public flags are read only inside LoginThread, so setting them after the
        /// thread has started has no reliable effect.
        /// </summary>
        public bool skipCheckForUpdate = false;
        public bool skipSyncUserAndUpdateLocal = false;
        public bool skipSyncMachineID = false;
        public bool skipLocalUserSync = false;
        AProgrammingPoints m_oProgrammingPoints;
        private clsApplicationObject m_oAppObject;
        private bool m_bBackgroundSyncSupported = false;

        #region constructor
        /// <summary>
        /// RemoteDataAccess may be null, in which case LoginThread creates one. authControl is cast
        /// to IAuthControl, so a non-null object that does not implement it throws
        /// InvalidCastException here. A null authControl selects the Username, Password and
        /// LocalMode arguments instead.
        /// </summary>
        public SplashBusinessLogic(
            IRemoteDataAccess RemoteDataAccess,
            ILoginConfiguration Config,
            bool bLogoff,
            bool SkipAutoLoaderDueToTerminalServices,
            AuthApplications Appl,
            bool ShowUI,
            bool SkipSync,
            Object authControl,
            String Username,
            String Password,
            bool LocalMode, string UpdateServerManifest,
            clsProxySettings Proxy,
            bool DisableLocalLogin,
            bool backgroundSyncSupported,
            clsApplicationObject appObject,
            AProgrammingPoints programmingPoints
        )
        {
            if (appObject == null)
                throw new ArgumentNullException("appObject is now required for all uses of the splash screen");

            if (appObject.User == null)
                throw new ArgumentNullException("appObject.User is now required for all uses of the splash screen");

            if (appObject.LocalDataAccess == null)
                throw new ArgumentNullException("appObject.LocalDataAccess is now required for all uses of the splash screen");

            oUser = appObject.User;
            m_LDA = appObject.LocalDataAccess;

            m_RDA = RemoteDataAccess;

            appConfig = Config;
            bLogOffApplcation = bLogoff;
            m_eAppl = Appl;
            m_SkipAutoLoaderDueToTerminalServices = SkipAutoLoaderDueToTerminalServices;
            m_bShowUI = ShowUI;
            m_bSkipSync = SkipSync;

            authControl1 = (IAuthControl)authControl;
            m_sUsername = Username;
            m_sPassword = Password;
            m_bLocalMode = LocalMode;
            oProxy = Proxy;
            m_btSalt = oUser.Salt;
            m_btHashedPassword = oUser.HashedPassword;
            bDisableLocalLogin = DisableLocalLogin;
            m_rootDirectory = appObject.AppPath;
            m_bBackgroundSyncSupported = backgroundSyncSupported;

            // Error starts as an empty exception rather than null. An error message from
            // authentication is later chained onto it as the inner exception.
            m_oError = new System.Exception();

            m_oAppObject = appObject;

            m_oProgrammingPoints = programmingPoints;
        }
        #endregion

        #region proprties
        /// <summary>
        /// This is set only by DoCheckForUpdates, when the autoloader answers SkipDb. Otherwise it
        /// stays false.
        /// </summary>
        public bool CustomDBUpdate
        {
            get
            {
                return m_bCustomDBUpdate;
            }
        }

        //Returns any errors collected.
        public System.Exception Error
        {
            get
            {
                return m_oError;
            }
        }

        /// <summary>
        /// Passed straight to AutoloaderManager.CheckForUpdates, so it must be set before
        /// LoginThread runs.
        /// </summary>
        public bool AllowBackgroundAutoloader { get; set; }

        /// <summary>
        /// retrieve the login state... we return a login state now, not a true/false anymore
        /// </summary>
        public LoginState ReturnLoginState
        {
            get
            {
                return t_eLS;
            }
        }




        //Returns the network fail value to the calling form.
        public bool NetworkFailed
        {
            get
            {
                // Returns false both before LoginThread has created the authenticator and when
                // authentication reported no network failure.
                return authenticate?.NetworkFailed == true;
            }
        }

        //Returns whether the password is about to expire to the calling form.
        public bool PasswordAboutToExpire
        {
            get
            {
                return t_bPasswordAboutToExpire;
            }
        }

        //Returns the local database's sync thread options as defined 
        //from the Web server
        public LocalSynchronizationThreadOptions LocalSyncThreadOptions
        {
            get
            {
                // Returns null until LoginThread has created the authenticator.
                if (this.authenticate != null)
                    return this.authenticate.LocalSyncThreadOptions;
                else
                    return null;
            }
        }
        #endregion

        #region Private Methods
        //This method runs one of the given delegates on the splash UI thread.
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox2 threadedDialog, Delegate inputDelegate, object[] options)
        {
            // Messages sent before the dialog's UI exists, or after the user cancels, are dropped
            // rather than invoked.
            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                    threadedDialog.Invoke(inputDelegate, options);
                else
                    threadedDialog.Invoke(inputDelegate);
            }
        }

        private void DisplayProgress(ZALDETIAThreadBox2 oThreadedUI, ZALDETIAThreadBox2.UpdateStatusMessageDelegate oD1, String Message)
        {
            // A null dialog means LoginThread is running without UI, so every progress message is
            // silently discarded.
            if (oThreadedUI != null)
            {
                RunDelegateOnThreadedUI(oThreadedUI, oD1, new object[] { Message });
            }
        }
        #endregion

        /// <summary>
        /// Maps the autoloader's answer onto a login state. An incomplete or failed autoloader run
        /// still yields LoginPass, so the user can log in and update later. Only ForceBreak blocks
        /// the login.
        /// </summary>
        private ZALDETIA.CommonLibrary.LoginState DoCheckForUpdates(IASIProgressCallback2 callback, ref string MessageToDisplayInThreadedDialog)
        {
            bool bAutoloaderComplete = false;
            // The local copy shadows the field, and the field itself is left unchanged here.
            // LoginThread calls this only after a Success login, when the state is LoginPass. So
            // an autoloader action outside the four cases below also returns LoginPass.
            var t_eLS = this.t_eLS;
            // The exception thrown here is caught by LoginThread's general catch, which sets
            // FailNoLogin.
            if (this.appConfig.AutoloaderService == null || this.appConfig.AutoloaderService.Length == 0)
                throw new ApplicationException("Missing the AutoloaderService configuration setting");

            bool customDb = false;
            AutoloaderAction returnValue = AutoloaderAction.SkipAll;
            // The server URL has its trailing '/' trimmed because the autoloader joins it with the
            // service name. The application name is passed only for Calnovio and is null
            // otherwise.
            returnValue = AutoloaderManager.CheckForUpdates(callback, this.m_rootDirectory, this.oUser.SessionCookie.SessionID, this.appConfig.RemoteServer1.TrimEnd('/'), this.appConfig.AutoloaderService, this.appConfig.SecureService, this.oUser.UserID, this.AllowBackgroundAutoloader, this.m_eAppl == AuthApplications.Calnovio ? "Calnovio" : null, appConfig.SkipAutoLoaderUpdate, this.m_bShowUI, out bAutoloaderComplete, out customDb, this.oUser.SessionCookie, this.oUser.UserName, this.oUser.Password);

            // do not block user if Autoloader fails. Log them in so they can protect their data and then try to update when new connection is obtained. 
            if (bAutoloaderComplete)
            {
                // The run may have brought the databases (the reporting one on a new installation): the local data access
                // the login goes on with looks them up again.
                this.m_LDA.Initialize(this.m_oAppObject.AppConfig.LocalUserDatabase);

                switch (returnValue)
                {
                    case AutoloaderAction.SkipAll:
                        t_eLS = LoginState.LoginPass;
                        break;
                    case AutoloaderAction.SkipDb:
                        // SuccessForceSync is not LoginPass. Every later step in LoginThread
                        // (version checks, server sync, local login, vendor database check) is
                        // therefore skipped, and the caller sees SuccessForceSync.
                        this.m_bCustomDBUpdate = customDb;
                        t_eLS = LoginState.SuccessForceSync;
                        break;
                    case AutoloaderAction.ForceBreak:
                        // FailUpdateRequired likewise skips all later LoginPass-gated steps in
                        // LoginThread.
                        t_eLS = LoginState.FailUpdateRequired;
                        break;
                    case AutoloaderAction.ErrorCompleting:
                        MessageToDisplayInThreadedDialog = SplashResources.Strings.LoginLocallyAndSkipUpdates;
                        t_eLS = LoginState.LoginPass;
                        break;
                }
            }
            else
            {
                // An incomplete run leaves the databases unreloaded and still lets the login
                // continue as a pass.
                t_eLS = LoginState.LoginPass;
                MessageToDisplayInThreadedDialog = SplashResources.Strings.LoginLocallyAndSkipUpdates;
            }

            return t_eLS;

        }
        #region public Methods

        /// <summary>
        /// Thread entry point. o may be null, or an IASIProgressCallback2 that must also be a
        /// ZALDETIAThreadBox2, otherwise the cast throws. Steps run in a fixed order: authenticate,
        /// check for updates, check versions, select the unit-configuration data access, server
        /// sync, local login, then verify the vendor databases. The result is left in
        /// ReturnLoginState and Error, and the dialog is always terminated in finally.
        /// </summary>
        public void LoginThread(Object o)
        {
            // Any object that is not an IASIProgressCallback2 becomes null here, and the login
            // then runs with no dialog.
            IASIProgressCallback2 t_IASIProgressCallback = null;
            if (o != null)
                t_IASIProgressCallback = o as IASIProgressCallback2;
            try
            {
                // Cleared at the start so that a reused instance does not report an expiry flag
                // from an earlier run.
                t_bPasswordAboutToExpire = false;

                ZALDETIAThreadBox2 threadedDialog = null;
                ZALDETIAThreadBox2.UpdateStatusMessageDelegate oD1 = null;
                ZALDETIAThreadBox2.NoParameterDelegate oD2 = null;

                if (t_IASIProgressCallback != null)
                {
                    threadedDialog = (ZALDETIAThreadBox2)t_IASIProgressCallback;
                    oD1 = new ZALDETIAThreadBox2.UpdateStatusMessageDelegate(threadedDialog.SetTextByDelegateOnly);
                    oD2 = new ZALDETIAThreadBox2.NoParameterDelegate(threadedDialog.InitializeByDelegateOnly);
                }

                if (threadedDialog != null)
                {
                    // The dialog is initialised before any status text is sent, so that later
                    // DisplayProgress calls find its UI created.
                    RunDelegateOnThreadedUI(threadedDialog, oD2, null);
                }

                oUser.Reset(false);

                // A remote data access is built from the configuration and user only when the
                // constructor received none. One built here is kept for later runs.
                if (m_RDA == null)
                    m_RDA = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(appConfig, oUser);

                DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusPreparingAuthModule);

                // A new authenticator is made on every run. NetworkFailed and
                // LocalSyncThreadOptions read from this instance.
                authenticate = new ZALDETIA.Authenticate.clsAuthenticate(m_RDA, m_LDA, appConfig, this.m_oAppObject?.RemoteDataAccessSQL, m_oAppObject, m_oProgrammingPoints);
                // With an auth control, credentials come from what the user entered there, and the
                // proxy settings are also applied. Without one, the constructor's values are used
                // and the proxy is not set.
                if (authControl1 != null)
                {
                    oUser.UserName = authControl1.UserName;
                    oUser.Password = authControl1.Password;
                    oUser.LocalMode = authControl1.LocalMode;
                    oUser.ProxySettings = oProxy;
                    oUser.Salt = authControl1.Salt;
                    oUser.HashedPassword = authControl1.HashedPassword;

                    if (bDisableLocalLogin)
                    {
                        authControl1.DisableLocalMode();
                    }
                }
                else
                {
                    oUser.UserName = m_sUsername;
                    oUser.Password = m_sPassword;
                    oUser.LocalMode = m_bLocalMode;
                    oUser.Salt = m_btSalt;
                    oUser.HashedPassword = m_btHashedPassword;
                }
                DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusAuthStarted);
                // Wall-clock times bracket only the AuthenticateUser call. They are recorded only
                // when a performance-data object is registered.
                DateTime startTime = System.DateTime.Now;
                LoginStatus returnValue = authenticate.AuthenticateUser(oUser, t_IASIProgressCallback, m_eAppl);
                DateTime endTime = System.DateTime.Now;


                if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(startTime, endTime, TimedInfoOperation.Authentication, false, unchecked((ConfiguratorTypes)(-1)), false);

                switch (returnValue)
                {
                    case LoginStatus.NoDatabase:
                    case LoginStatus.Success:
                        // NoDatabase is treated as success but sets PasswordAboutToExpire.
                        // Rewriting returnValue to Success lets bCheckForUpdates below become true
                        // for this case too.
                        if (returnValue == LoginStatus.NoDatabase)
                        {
                            t_bPasswordAboutToExpire = true;
                            returnValue = LoginStatus.Success;
                            DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusAuthSuccess);
                            t_eLS = LoginState.LoginPass;
                        }
                        else
                        {
                            DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusAuthSuccess);
                            t_eLS = LoginState.LoginPass;
                        }
                        break;
                    case LoginStatus.BadUserNameOrPassword:
                        t_eLS = LoginState.LoginFail;
                        break;
                    case LoginStatus.UsernameAvailable:
                        t_eLS = LoginState.FailInvalidUsernameForActivation;
                        break;
                    case LoginStatus.AccountLocked:
                        t_eLS = LoginState.FailAccountLocked;
                        break;
                    case LoginStatus.Duplicate:
                        t_eLS = LoginState.FailDuplicate;
                        break;
                    case LoginStatus.RegisterSendEmail:
                        t_eLS = LoginState.Register_Send_Email;
                        break;
                    case LoginStatus.FailActivateUser:
                        t_eLS = LoginState.FailActivateUser;
                        break;
                    case LoginStatus.FailPasswordCreation:
                        t_eLS = LoginState.FailPasswordCreation;
                        break;
                    case LoginStatus.FailPreLoginCriteria:
                        // For a manufacturer, ProceedWithFailedServerLogin is not LoginPass and
                        // returnValue stays FailPreLoginCriteria. That means no update check and
                        // no later gated step. Any other user continues exactly as after Success.
                        if (oUser.Manufacturer)
                        {
                            t_eLS = LoginState.ProceedWithFailedServerLogin;
                            DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusServerLoginFailed);
                        }
                        else
                        {
                            returnValue = LoginStatus.Success;
                            t_eLS = LoginState.LoginPass;
                        }
                        break;
                    default:
                        t_eLS = LoginState.FailNoLogin;
                        break;
                }

                // This also prints for ProceedWithFailedServerLogin, even though that state lets
                // the caller continue.
                if (t_eLS != LoginState.LoginPass)
                {
                    DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusAuthFailed);
                }

                DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusAuthCompleted);

                // Updates are checked only when online and authenticated, for AdvancedPackage, for
                // Calnovio, or for any other application except VendorManager and PKVendor that
                // has a local database.
                bool bCheckForUpdates = (!oUser.LocalMode &&
                        ((this.m_eAppl == AuthApplications.AdvancedPackage) ||
                        (this.m_eAppl == AuthApplications.Calnovio) ||
                        ((this.m_eAppl != AuthApplications.VendorManager) &&
                        (this.m_eAppl != AuthApplications.PKVendor) &&
                        (this.m_LDA != null)))) && (returnValue == LoginStatus.Success);

                // Example: an online Calnovio user with Success and skipCheckForUpdate false
                // enters this block. The same user with LocalMode set, or with any failed status,
                // does not.
                if (bCheckForUpdates && !skipCheckForUpdate)
                {
                    DisplayProgress(threadedDialog, oD1, "");
                    DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusCheckingForUpdates);

                    string strAutoloaderMessage = null;

                    //force a skip of autoupdate if they are logging off.. don't update twice
                    if (m_SkipAutoLoaderDueToTerminalServices)
                    {
                        // Under terminal services the autoloader is never called, and the state is
                        // forced to LoginPass with an explanatory message.
                        strAutoloaderMessage = SplashResources.Strings.SkippingAutoloaderUpdatesDueToTerminalServices;
                        t_eLS = LoginState.LoginPass;
                    }
                    else if (!m_bShowUI && this.bLogOffApplcation)
                        t_eLS = LoginState.LoginPass;
                    else if (oUser.LocalMode || this.bLogOffApplcation)
                    {
                        // When logging off, the message asks the user to log in again. Otherwise
                        // it explains that updates are skipped for local login. Either way the
                        // state becomes LoginPass.
                        strAutoloaderMessage = this.bLogOffApplcation ? SplashResources.Strings.LoginAgainAndSkipUpdates : SplashResources.Strings.LoginLocallyAndSkipUpdates;
                        t_eLS = LoginState.LoginPass;
                    }
                    else
                    {
                        // The autoloader's answer replaces the state, and it may set
                        // strAutoloaderMessage through the ref argument.
                        t_eLS = DoCheckForUpdates(t_IASIProgressCallback, ref strAutoloaderMessage);
                    }

                    if (strAutoloaderMessage != null)
                    {
                        DisplayProgress(threadedDialog, oD1, strAutoloaderMessage);
                    }
                }

                // A cancel is honoured only here, after the update check. The early return still
                // runs the finally block.
                if (t_IASIProgressCallback != null && t_IASIProgressCallback.Canceled)
                {
                    t_eLS = LoginState.UserExit;
                    return;
                }

                bool bSync1;
                bool bCheckMachineID = false;

                // AdvancedPackage and Calnovio sync with a machine-ID check passed into
                // SyncronizeUser. StandardPackage and WHIT sync without it. Every other
                // application neither syncs nor does local login.
                if (m_eAppl == AuthApplications.AdvancedPackage || m_eAppl == AuthApplications.Calnovio)
                {
                    bSync1 = true;
                    bCheckMachineID = true;
                }
                else if (m_eAppl == AuthApplications.StandardPackage || m_eAppl == AuthApplications.WHIT)
                {
                    bSync1 = true;
                    bCheckMachineID = false;
                }
                else
                {
                    bSync1 = false;
                    bCheckMachineID = false;
                }

                // Example: Calnovio online with no skip flags gives true. The same user in local
                // mode, or with SkipSync, gives false, although the local-login step below still
                // runs because it tests bSync1.
                bool bSync = bSync1 && (!m_bSkipSync) && (!oUser.LocalMode) && !this.skipSyncUserAndUpdateLocal;

                //only do the check once the normal sync process is over.. there may be no need to do anything if it is successfull
                if (t_eLS == LoginState.LoginPass && ApplicationVersioning.Enabled)
                {
                    DisplayProgress(threadedDialog, oD1, string.Empty);
                    DisplayProgress(threadedDialog, oD1, SplashResources.Strings.CheckingVersionCompatibility);
                    // Both version lines are tab-indented under the heading. Null versions appear
                    // as 0.0.0.0.
                    DisplayProgress(threadedDialog, oD1, "\t" + BuildLocalVersioningMessage());
                    DisplayProgress(threadedDialog, oD1, "\t" + BuildServerVersioningMessage());

                    // When versions are unsupported, only a non-manufacturer AdvancedPackage user
                    // keeps LoginPass. Sync is suppressed in every case.
                    if (!ApplicationVersioning.AreAllVersionsSupportedForUser(oUser.Manufacturer))
                    {
                        //break if this is a vendor or another application.
                        if (oUser.Manufacturer || m_eAppl != AuthApplications.AdvancedPackage)
                        {
                            // This state is not LoginPass, so sync, local login and the vendor
                            // check are all skipped.
                            t_eLS = LoginState.IncompatibleVersion;
                            DisplayProgress(threadedDialog, oD1, SplashResources.Strings.VersionCompatibilityChecksFailed);
                        }

                        //this may be a disabled feature on the server.. regardless don't force a sync.. it is inconsistent anyways.
                        bSync = false;

                    }
                    else
                        DisplayProgress(threadedDialog, oD1, SplashResources.Strings.VersionCompatibilityChecksSucceeded);
                }

                //check versioning even in sql and non required situations.. inform however
                if (t_eLS == LoginState.LoginPass && !ApplicationVersioning.Enabled && bSync && this.m_oAppObject != null)
                {
                    // This informational check runs only when versioning is disabled. Only
                    // showMessage affects the login. success and showMessageInternal are
                    // discarded. With an empty server version list, showMessage stays false and
                    // sync goes ahead.
                    bool showMessage = false;
                    var wtApps = m_oAppObject.RemoteDataAccess.ApplicationVersions;
                    if (wtApps.Count > 0)
                    {
                        bool showMessageInternal = false;
                        bool success = false;
                        FENMEROApplicationVersions.CheckApplicationVersion(wtApps, m_oAppObject.ApplicationVersions, oUser.Manufacturer, ref success, ref showMessageInternal, ref showMessage);
                    }

                    //ensure that it is forced if needed..
                    if (showMessage)
                    {
                        // When CheckApplicationVersion asks for a message, the server sync is
                        // skipped. Local login still runs when bSync1 allows it.
                        bSync = false;
                    }
                }

                //ensure that we are using the correct unit config data access
                if (!oUser.Manufacturer && this.m_eAppl == AuthApplications.AdvancedPackage)
                {
                    // This step is not gated on the login state, so it runs even after a failure.
                    // Non-manufacturer AdvancedPackage users always get a freshly built local
                    // unit-configuration access, even if one was already set. For manufacturers, a
                    // local one is cleared and nothing replaces it here.
                    if (clsLineItemMaster.UnitConfigurationDataAccess is FENMERO.UnitConfigurationDataAccess.RemoteUnitConfigurationDataAccess || clsLineItemMaster.UnitConfigurationDataAccess is FENMERO.UnitConfigurationDataAccess.RemotedUnitConfigurationDataAccess)
                        clsLineItemMaster.UnitConfigurationDataAccess = null;

                    //ensure that we are using the local data access!
                    clsLineItemMaster.UnitConfigurationDataAccess = new FENMERO.UnitConfigurationDataAccess.LocalUnitConfigurationDataAccess(new LocalUnitConfigurationDataAccessConfiguration(appConfig.LocalCenterPointDatabase, appConfig.EnablePOFunctionality));
                }
                else if (oUser.Manufacturer && clsLineItemMaster.UnitConfigurationDataAccess is FENMERO.UnitConfigurationDataAccess.LocalUnitConfigurationDataAccess)
                    clsLineItemMaster.UnitConfigurationDataAccess = null;

                // Records whether server sync ran, so the local-login step prints its own heading
                // only when sync did not.
                bool bSyncPerformed = false;

                if (t_eLS == LoginState.LoginPass && bSync)
                {
                    bSyncPerformed = true;

                    DisplayProgress(threadedDialog, oD1, "");
                    DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusSyncStarted);

                    authenticate.SkipSync = m_bSkipSync;
                    DateTime startTime1 = System.DateTime.Now;
                    // The sync result overwrites the authentication result in returnValue, and the
                    // switch below maps only this value.
                    returnValue = authenticate.SyncronizeUser(oUser, t_IASIProgressCallback, this.m_bBackgroundSyncSupported, bCheckMachineID);
                    DateTime endTime1 = System.DateTime.Now;

                    if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(startTime1, endTime1, TimedInfoOperation.LoginSync, false, unchecked((ConfiguratorTypes)(-1)), false);

                    // The machine-ID sync runs only for AdvancedPackage, only after a successful
                    // user sync, and only when skipSyncMachineID is false. Its result then
                    // replaces returnValue.
                    bool bPerformMachineCheck = m_eAppl == AuthApplications.AdvancedPackage;

                    if (returnValue == LoginStatus.Success && bPerformMachineCheck && !this.skipSyncMachineID)
                    {
                        returnValue = authenticate.SyncronizeMachineID(oUser, t_IASIProgressCallback);
                    }

                    // Unlike the authentication switch, NoDatabase and FailPreLoginCriteria fall
                    // to FailNoLogin here. Disjoint and LocalDatabaseCorrupt get their own states.
                    switch (returnValue)
                    {
                        case LoginStatus.BadUserNameOrPassword:
                            t_eLS = LoginState.LoginFail;
                            break;
                        case LoginStatus.UsernameAvailable:
                            t_eLS = LoginState.FailInvalidUsernameForActivation;
                            break;
                        case LoginStatus.RegisterSendEmail:
                            t_eLS = LoginState.Register_Send_Email;
                            break;
                        case LoginStatus.AccountLocked:
                            t_eLS = LoginState.FailAccountLocked;
                            break;
                        case LoginStatus.Duplicate:
                            t_eLS = LoginState.FailDuplicate;
                            break;
                        case LoginStatus.Disjoint:
                            t_eLS = LoginState.FailDisjoint;
                            break;
                        case LoginStatus.LocalDatabaseCorrupt:
                            t_eLS = LoginState.LocalDatabaseCorrupt;
                            break;
                        case LoginStatus.Success:
                            t_eLS = LoginState.LoginPass;
                            break;
                        default:
                            t_eLS = LoginState.FailNoLogin;
                            break;
                    }

                    if (t_eLS != LoginState.LoginPass)
                    {
                        DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusSyncFailed);
                    }
                    else
                    {
                        DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusSyncSuccess);

                        // The server timestamp is saved only after a successful sync and only when
                        // the server returns it successfully. A failed fetch is ignored without
                        // changing the state.
                        DateTime serverTimeStamp = DateTime.MinValue;
                        if (this.m_RDA.GetServerTimeStamp(ref serverTimeStamp) == ReturnCodes.Success)
                            this.m_LDA.SaveServerTimeStamp(serverTimeStamp);
                    }

                    DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusSyncCompleted);
                }

                // Local login runs for every sync-capable application still at LoginPass, whether
                // or not the server sync ran, unless skipLocalUserSync is set.
                if (t_eLS == LoginState.LoginPass && bSync1 && !this.skipLocalUserSync)
                {
                    if (!bSyncPerformed)
                    {
                        DisplayProgress(threadedDialog, oD1, "");
                        DisplayProgress(threadedDialog, oD1, SplashResources.Strings.StatusLoginLocally);
                    }

                    // On success the user's security, brands and, in local mode only, license IDs
                    // are loaded from the local database. On failure the whole login becomes
                    // LoginFail.
                    if (m_LDA.AuthenticateUser(oUser))
                    {
                        oUser.SecurityXML = m_LDA.GetUserSecurity();
                        oUser.BrandIDs = m_LDA.GetUsersToBrands(oUser.UserID);
                        if (oUser.LocalMode)
                            oUser.LicenseIDs = m_LDA.GetAllLicenseIDsForUser(oUser.UserID, oUser.UserContext);
                    }
                    else
                    {
                        t_eLS = LoginState.LoginFail;
                    }
                }

                //While this is probably not true, this logic enables reporting of different errors in the future.
                if (t_eLS == LoginState.FailNoLogin && authenticate != null && !String.IsNullOrEmpty(authenticate.m_sErrorMessage))
                    m_oError = new System.Exception(authenticate.m_sErrorMessage, m_oError);

                // Only a non-manufacturer AdvancedPackage login that is still passing checks the
                // vendor databases. A LocalDatabaseCorruptException from this check is turned into
                // LocalDatabaseCorrupt by the catch below.
                if ((m_eAppl == AuthApplications.AdvancedPackage) && (t_eLS == LoginState.LoginPass) && (!oUser.Manufacturer))
                    CheckLocalVendorDatabaseCorrupt();
            }
            catch (System.Threading.ThreadAbortException e)
            {
                // The runtime re-raises a ThreadAbortException when this catch ends. The state and
                // error set here, and the finally block, still take effect.
                t_eLS = LoginState.FailNoLogin;
                m_oError = e;
            }
            catch (ZALDETIA.ApplicationObject.LocalSynchronizationBusinessLogic.LocalDatabaseCorruptException ex)
            {
                t_eLS = LoginState.LocalDatabaseCorrupt;
                // Error receives the wrapped inner exception, not the
                // LocalDatabaseCorruptException itself.
                m_oError = ex.InnerException;
            }
            catch (System.Exception e)
            {
                // Any other exception, including a missing autoloader setting, ends as
                // FailNoLogin, with the exception kept in Error.
                t_eLS = LoginState.FailNoLogin;
                m_oError = e;
            }
            finally
            {
                // The finally block runs on every exit, including the early UserExit return.
                // RunDelegateOnThreadedUI drops the call when the dialog reports Canceled, so
                // TerminateByDelegateOnly is invoked only for a dialog whose UI exists and that
                // has not been canceled.
                if (t_IASIProgressCallback != null)
                {
                    ZALDETIAThreadBox2 threadedDialog = (ZALDETIAThreadBox2)t_IASIProgressCallback;
                    ZALDETIAThreadBox2.NoParameterDelegate oD2 = new ZALDETIAThreadBox2.NoParameterDelegate(threadedDialog.TerminateByDelegateOnly);

                    RunDelegateOnThreadedUI(threadedDialog, oD2, null);
                }
            }
        }

        /// <summary>
        /// Each active vendor database is verified in turn. An exception from one verification
        /// stops the rest and propagates to LoginThread's catches.
        /// </summary>
        private void CheckLocalVendorDatabaseCorrupt()
        {
            //Check the local vendor databases
            if ((this.m_LDA != null) && (authenticate != null))
            {
                foreach (PKVendor t_NextVendor in this.m_LDA.GetActivePKVendors(true))
                {
                    authenticate.VerifyLocalPkVendorDatabase(t_NextVendor);
                }
            }
        }

        internal static string BuildLocalVersioningMessage()
        {
            // The message reflects whatever the static ApplicationVersioning holds at call time,
            // with a null version shown as 0.0.0.0.
            var realVersion = ApplicationVersioning.ApplicationVersion == null ? "0.0.0.0" : ApplicationVersioning.ApplicationVersion.ToString();
            var customVersion = ApplicationVersioning.ApplicationCustomVersion == null ? "0.0.0.0" : ApplicationVersioning.ApplicationCustomVersion.ToString();
            return string.Format(SplashResources.Strings.ApplicationVersionLocal, realVersion, customVersion);
        }

        internal static string BuildServerVersioningMessage()
        {
            // Same formatting as the local message, using the server's real and custom versions.
            var realVersion = ApplicationVersioning.ServerVersion == null ? "0.0.0.0" : ApplicationVersioning.ServerVersion.ToString();
            var customVersion = ApplicationVersioning.ServerCustomVersion == null ? "0.0.0.0" : ApplicationVersioning.ServerCustomVersion.ToString();
            return string.Format(SplashResources.Strings.ApplicationVersionServer, realVersion, customVersion);
        }

        public static string BuildIncompatibleVersionMessage()
        {
            // The message is four lines: the mismatch notice, the tab-indented local versions, the
            // tab-indented server versions, and the request to verify the installed version.
            return SplashResources.Strings.ApplicationNotInSync +
                Environment.NewLine +
                "\t" +
                BuildLocalVersioningMessage() +
                Environment.NewLine + "\t" +
                BuildServerVersioningMessage() +
                Environment.NewLine +
                SplashResources.Strings.PleaseVerifyThatYouHaveTheCorrectVersionOfTheApplication;
        }

        #endregion
    }
}
