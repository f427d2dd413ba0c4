using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Security;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.SeparationMode;
using ZALDETIA.CommonLibrary.TerminalServer;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia;
using WeltaRia.ClientApplication;
using ZALDETIA.Errorhandler;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.Authenticate;
using WeltaRia.ProgrammingPoints;
using System.Net;
using WeltaRia.SplashScreen;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.ApplicationObject;
using ZALDETIA.User;
using ZALDETIA.LocalDataAccess;
using WeltaRia.WebCommon;
using WeltaRia.TouchQuote;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace CenterpointMain
{
   /// <summary>
   /// This program is used to launch the Centerpoint program.
   /// </summary>
   [SupportIPCCredentials]
   internal static class CenterPointMain
   {
      private const string SERVICE_LOCK_FILE = @"\PM_Lock";
      private static bool m_bIsSilentMode;
      private static bool m_bIsColdStartHelper;

      private const int AutoloaderCleanUpTime = 7000;

      #region Main

      /// <summary>
      /// The main entry point for the application.
      /// </summary>
      [STAThread]
      private static void Main(string[] args)
      {
         // Enable visual styles
         Application.EnableVisualStyles();

         // Setup
         Application.ThreadException += Application_ThreadException;
         Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException);
         AppDomain.CurrentDomain.UnhandledException +=
            CurrentDomain_UnhandledException;

         Thread.CurrentThread.Name = "Main Thread";

         RunMainLogic(args);
      }

      private static void MDBThread()
      {
         clsDataAccess.OpenAndCloseDB();
      }

      private static void RunMainLogic(string[] args)
      {
         // Get copies of the program arguments
         AlternateLoginProcessData loginProcessData = new AlternateLoginProcessData(args);
         loginProcessData.OriginalArgs = args;

         try
         {
            QuotingApplicationUI QuotingAppUI = QuotingApplicationUI.Unspecified;
            if (args != null)
            {
               foreach (var arg in args)
               {
                  switch ((arg ?? String.Empty).ToLower())
                  {
                     case "runcenterpoint":
                        QuotingAppUI = QuotingApplicationUI.CenterPoint;
                        break;

                     case "runtouchquote":
                        QuotingAppUI = QuotingApplicationUI.TouchQuoteForWindows;
                        break;
                  }
               }
            }

            if (AlternateLoginProcessData.GetArgsAt(args, 10) == "CS" || AlternateLoginProcessData.GetArgsAt(args, 2) == "CS")
               m_bIsColdStartHelper = true;

            //Update Launch Time
            //Measuring Software Startup
            DateTime retailLoginBeginTime = DateTime.Now;
            TimeSpan ProgrammingPointLogicTime = TimeSpan.MinValue;

            Thread MDBthread = new Thread(new ThreadStart(MDBThread));
            MDBthread.Name = "MDBThread";
            MDBthread.Start();
            
            //Started from the Launcher
            if (!loginProcessData.AutoloaderProcess && loginProcessData.Sync)
            {
               m_bIsSilentMode = true;
               LoginStatus loginStatus = LoginStatus.Success;
               clsAuthenticate.IsAnotherSessionRunning(ref loginStatus);
               if (loginStatus == LoginStatus.AlreadyLoggedIn)
                  Environment.Exit(0);
            }
            if (!loginProcessData.AutoloaderProcess && m_bIsColdStartHelper)
            {
               m_bIsSilentMode = true;
               m_bIsColdStartHelper = true;
               LoginStatus loginStatus = LoginStatus.Success;
               clsAuthenticate.IsAnotherSessionRunning(ref loginStatus);
               if (loginStatus == LoginStatus.AlreadyLoggedIn)
                  Environment.Exit(0);
            }

            if (AutoloaderLockFileCheckShouldStopCP())
            {

               // Shutting down when an update is in progress
               System.Windows.Forms.Timer oShutdownTimer = new System.Windows.Forms.Timer();
               oShutdownTimer.Tick += new EventHandler(oShutdownTimer_Tick);
               oShutdownTimer.Interval = 10000;
               oShutdownTimer.Start();
               if (!m_bIsSilentMode)
                  ZALDETIABox.Show(CenterpointMainResources.Strings.ThisApplicationIsCurrentlyBeingUpdatedPleaseAttemptToExecuteTheApplicationAgainInAFewMinutes,
                      CenterpointMainResources.Strings.Alert);
               return;
            }

            if (new FileInfo(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\check.ontheserver").Exists)
            {
               string message = "SeldaVex can only be run from a client directory.";
               if (!m_bIsSilentMode)
                  MessageBox.Show(message, @"Error - SeldaVex.exe");
               return;
            }

            if (args.Length >= 2)
            {
               string server = GetAuthServer(args);
               if (!string.IsNullOrEmpty(server))
               {
                  try
                  {
                     UserInfo ui = ObtainCredentials(server);
                     if (ui != null)
                     {
                        loginProcessData.UserName = ui.UserName;
                        loginProcessData.Password = ui.Password;
                     }
                     else
                     {
                        loginProcessData.UserName = string.Empty;
                        loginProcessData.Password = string.Empty;
                     }
                  }
                  catch (Exception IPCException)
                  {
                     ErrorLogging.WriteToErrorLog(IPCException);
                     loginProcessData.UserName = string.Empty;
                     loginProcessData.Password = string.Empty;
                  }
               }
            }

            // Wait for the autoloader to close
            int myCounter = 0;
            bool IsAutoLoaderRunning = true;
            bool BelowCleanupTime = true;

            string AutoLoaderRunMode = ""; //will contain Service, TerminalServices, System Tray, or "" for application is not running
            do
            {
               IsAutoLoaderRunning = TerminalServicesStartup.IsAutoloaderRunning(ref AutoLoaderRunMode);
               if (IsAutoLoaderRunning)
               {
                  BelowCleanupTime = myCounter < AutoloaderCleanUpTime;
                  if (BelowCleanupTime)
                  {
                     myCounter += 1000;
                     Thread.Sleep(1000);
                  }
               }
            } while (IsAutoLoaderRunning && BelowCleanupTime);


            if (IsAutoLoaderRunning)
            {
               string message;
               string caption;
               if (loginProcessData.AutoloaderProcess)
               {
                  message = AutoLoaderRunMode + CenterpointMainResources.Strings.IsStillCleaningUpAfter +
                            AutoloaderCleanUpTime +
                            " ms.\n" +
                            CenterpointMainResources.Strings.PleaseTryToRunSeldaVexExeAgain;
                  caption = CenterpointMainResources.Strings.Warning;
               }
               else
               {
                  message = AutoLoaderRunMode +
                     CenterpointMainResources.Strings.IsCurrentlyRunningPleaseWaitForItToFinish;
                  caption = CenterpointMainResources.Strings.AutoloaderProcess;
               }
               if (!m_bIsSilentMode)
                  ZALDETIABox.Show(message, caption, MessageBoxButtons.OK);
               return;
            }

            string appPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            Directory.SetCurrentDirectory(appPath);

            /*
             * On a startup where multiple instances are attempted, terminal services
             * cold start will kick in on cloud servers to sync up the copy of the
             * code from the SOURCE directory to a shared drive
             * which will take forever so we need to ensure that this is only done
             * once and then skip after that step is done
             * 
             * So we need to read the customer.ini BEFORE the appObject is instantiated
             * because the application object will copy the customer.ini, thus this needs
             * to come first since if the appObject is instantiated then the copy of the
             * app will already be on the shared drive and then the cold start will
             * get skipped
             */
            clsApplicationConfiguration appConfigPreInit = new clsApplicationConfiguration(null, false, true);
            if (appConfigPreInit.SeparationMode == SeparationMode.Separated) // TQUO Applications that are separated cannot be run by themselves
            {
               string message = "SeldaVex cannot be run because this is a separated system.";
               if (!m_bIsSilentMode)
                  MessageBox.Show(message, @"Error - SeldaVex.exe");
               return;
            }

            ServicePointManager.SecurityProtocol = (SecurityProtocolType)((int)ServicePointManager.SecurityProtocol | appConfigPreInit.AdditionalServiceSecurityProtocols);

            //If these two conditions are true, then we will skip using local databases
            //because in a Terminal Server environment, we use the Shared App Folder to store everything in a terminal server as well. 
            bool SkipLocalDataAccessInitialization = appConfigPreInit.UseSharedAppFolderForTerminalServices && TerminalServer.IsTerminalSession();

            /*
             * The Centerpoint API Listener will temporarily cause the main centerpoint.sdf to be missing and this method will then erroneously look for it in the shared terminal services path and attempt to copy it down again. 
             * Moved the method call below other startup code that is likely to be executed in the background during the brief window of the main sdf being missing
             */
            TerminalServicesStartup.HandleMissingMainCenterPointSDF(appConfigPreInit, SkipLocalDataAccessInitialization, appPath);

            //Create an instance of the application object
            clsApplicationObject AppObject = new clsApplicationObject(
               new ApplicationObjectCreationParams()
               {
                  AppPath = appPath,
                  AppConfig = appConfigPreInit,
                  SkipLocalDataAccessInitialization = SkipLocalDataAccessInitialization
               });

            if (AppObject.AppConfig.ForceUserMeasurementType != -1)
               AppObject.User.ApplicationPreferences.UserType = (ManufacturerMeasurementTypes)AppObject.AppConfig.ForceUserMeasurementType;
            AddPerformanceDataStatic.AddPerformanceDataObject = AppObject;

            #region Set Language to selected language
            //Check if the application is using the application object's interface 
            //culture - to handle falling back on the OS language, 
            //instead of forcing a Set of language here each time
            if (AppObject.User.ApplicationPreferences.InterfaceCulture.LCID !=
                (System.Globalization.CultureInfo.InvariantCulture.LCID) &&
                AppObject.User.ApplicationPreferences.InterfaceCulture.LCID != System.Windows.Forms.Application.CurrentCulture.LCID)
            {
               System.Windows.Forms.Application.CurrentCulture = AppObject.User.ApplicationPreferences.InterfaceCulture;
               System.Threading.Thread.CurrentThread.CurrentCulture = System.Windows.Forms.Application.CurrentCulture;    // under Mono the setter above leaves the thread's culture as it was
               System.Threading.Thread.CurrentThread.CurrentUICulture = System.Windows.Forms.Application.CurrentCulture;
                    //changing the Current culture does not change the UI culture as well
            }
                // if the Current Culture, is not the Same as the Current UI Culture set The Current UI Culture
                // to Match the Current Culture, Since in W7 running up in Madin Server mode will by default
                // set the Current Culture to en-US, but will use Windows Dates display, Also if Culture is set
                // to English, Then set Current UI Culture to Invariant Culture.
            else if (System.Threading.Thread.CurrentThread.CurrentUICulture.LCID !=
                     System.Windows.Forms.Application.CurrentCulture.LCID)
            {
               System.Threading.Thread.CurrentThread.CurrentUICulture = System.Windows.Forms.Application.CurrentCulture;
            }
            AppObject.AppConfig.LoadLocalizedConfiguration(System.Windows.Forms.Application.CurrentCulture.Name);
            var initialCulture = System.Windows.Forms.Application.CurrentCulture.LCID;
            #endregion
            //Create an instance of the program points
            AProgrammingPoints ProgrammingPoints = ProgrammingPointsHelper.CreateProgrammingPoints(AppObject.AppConfig);

            //*** Customer Login Addition - 1 of 2 ***
            //allows customers to derive startup behavior and perform some custom login work
            //the default behavior is to do no work during login by this programming point
            //during this Alternate Login Process, the login form can be skipped using flags
            //instead of a hard-coded user name and password
            loginProcessData.AppObject = AppObject;
            //Doing this to get the user's UserName and password if we autologin
            ProgrammingPoints.AlternateLoginProcess(loginProcessData);
            if (!loginProcessData.AutoloaderProcess)
            {
               if (loginProcessData.VendorMode)
                  AppObject.VendorMode = true;
               if (loginProcessData.VendorMode)
                  AppObject.VendorModePortFile = loginProcessData.VendorModePortFile;
            }

            ProgrammingPoints.BeforeLaunchCenterpoint(new BeforeLaunchCenterpointInfo(AppObject, args, loginProcessData));
            if (m_bIsColdStartHelper) AppObject.AppConfig.AllowMultipleSessions = false;

            AppObject.SetStaticVariables(); //So this info can be used in ValidationHelper

            Icon ApplicationIcon = GetApplicationIcon(AppObject);

            if (SkipLocalDataAccessInitialization)
            {
               if (!TerminalServicesStartup.DoTerminalServicesStartupProcessing(new TerminalServicesStartup.TerminalServicesStartupParameters(AppObject), CenterpointMainResources.Strings.RunningTerminalServicesStartupProcessing, CenterpointMainResources.Strings.TerminalServicesLoginCaption))
               {
                  if (!m_bIsSilentMode)
                     MessageBox.Show(
                        String.Format(CenterpointMainResources.Strings.TerminalServicesStartupFailureMessage, TerminalServicesStartup.GetLogFilePath(AppObject.AppConfig)),
                        AppObject.AppConfig.ApplicationName);
                  return;
               }
               AppObject.InitializeAfterTerminalServicesStartup();
            }

            //clients can always login locally
            loginProcessData.LocalMode = loginProcessData.LocalMode || AppObject.AppConfig.AlwaysLoginLocally;

            if (loginProcessData.SyncInternalUsers)
            {
               //route to legacy code
               //this is the function used by the launcher executable.
               AppObject.CreateRemoteDataAccessSQL(actOnLoginWebservice: true);
               clsAuthenticate LoginAuthenticator = new clsAuthenticate(AppObject.RemoteDataAccess, AppObject.LocalDataAccess, AppObject.AppConfig, AppObject.RemoteDataAccessSQL, AppObject, ProgrammingPoints);
               AppObject.User.UserName = loginProcessData.UserName;
               AppObject.User.Password = loginProcessData.Password;
               AppObject.User.LocalMode = false;
               clsAuthenticate.SyncAllInternalUsersExitCodes exitCode;
               if (LoginAuthenticator.AuthenticateUser(AppObject.User, null, AuthApplications.Centerpoint) == LoginStatus.Success)
                  exitCode = LoginAuthenticator.SyncAllInternalUsers();
               else
                  exitCode = clsAuthenticate.SyncAllInternalUsersExitCodes.AuthenticationFailed;
               //Call it nicely
               Environment.Exit(Convert.ToInt32(exitCode));
            }

            //Show Splash Screen only if there's no UserName, or customer is forcing the Splash Screen.
            //don't want to show the splash screen for an AuthenticationInterface
            bool showFullSplashScreen = !AppObject.VendorMode && !loginProcessData.NoSplashScreen && !m_bIsSilentMode;

            LoginState SplashScreenLoginResult = LoginState.None;

            bool operateLocalDatabaseOnly = false;
            //Starting CP through TQ ... there is a user name and password and command line arguments
            //CP will show up beyond the login form with the retail flag set to false because the username and 
            //password are not sent through on the autoloader call in this scenario and to fix it ... 
            bool perform_login_logic = true;
            if ((args.Length >= 2 ||
                 (!string.IsNullOrEmpty(loginProcessData.UserName) && !string.IsNullOrEmpty(loginProcessData.Password))))
               if (args.Length == 0 || !("AutoloaderProcess" == args[0]))
                  if (loginProcessData.SkipAutoloader)
                     operateLocalDatabaseOnly = true;

            //If there is a local userid and password on the initial show, or the user is forcing the full splash screen 
            //then don't check these
            if (((args.Length < 2) && (string.IsNullOrEmpty(loginProcessData.UserName) || string.IsNullOrEmpty(loginProcessData.Password)))
               || ((args.Length != 0) && (args[0] == "AutoloaderProcess")))
            {
               //log in directly as retail user if AllowAutoLogin is true
               string usernameandpassword;
               if (AppObject.AppConfig.AllowAutoLogin && File.Exists(appPath + "\\userinfo.txt"))
               {
                  //Need to get username/password from the file
                  try
                  {
                     StreamReader reader = new StreamReader(appPath + "\\userinfo.txt");
                     //Ensure that auto logins only work in the beginning 60 days after the account was last logged in
                     AppObject.AppConfig.LastLoginDayLimit = 60;
                     usernameandpassword = reader.ReadToEnd();
                     loginProcessData.UserName = usernameandpassword.Substring(0, usernameandpassword.IndexOf('|'));
                     loginProcessData.Password = usernameandpassword.Substring(loginProcessData.UserName.Length + 1);
                  }
                  catch (ArgumentOutOfRangeException)
                  {
                     if (!m_bIsSilentMode)
                        ZALDETIABox.Show(
                           CenterpointMainResources.Strings.UnableToLogInVerifyThatTheUsernameAndPasswordAreInTheCorrectFormatAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator,
                           AppObject.AppConfig.ApplicationName + CenterpointMainResources.Strings.Login, MessageBoxButtons.OK, SystemIcons.Error);
                     perform_login_logic = false;
                  }
                  catch (System.FormatException)
                  {
                     if (!m_bIsSilentMode)
                        ZALDETIABox.Show(
                           CenterpointMainResources.Strings.UnableToLogInVerifyThatTheClientIDHas16DigitsAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator,
                           AppObject.AppConfig.ApplicationName + CenterpointMainResources.Strings.Login, MessageBoxButtons.OK, SystemIcons.Error);
                     perform_login_logic = false;
                  }
               }
               else
               {
                  DateTime autoLoginStartTime = DateTime.Now;

                  var findAutoLoginUserParameters = new FindAutoLoginUserParameters(AppObject);

                  if (ProgrammingPoints.FindAutoLoginUser(findAutoLoginUserParameters))
                  {
                     loginProcessData.UserName = findAutoLoginUserParameters.UserName;
                     loginProcessData.Password = findAutoLoginUserParameters.Password;
                  }
                  else
                  {
                     if (!m_bIsSilentMode && !AppObject.AppConfig.SuppressAutoLoginFailureMessage)
                     {
                        ZALDETIABox.Show(CenterpointMainResources.Strings.UnableToLoginCouldNotFindAutoLoginInformationIfThisProblemPersistsContactYourSystemAdministrator,
                                       AppObject.AppConfig.ApplicationName + CenterpointMainResources.Strings.Login, MessageBoxButtons.OK, SystemIcons.Error);
                     }
                     perform_login_logic = false;
                  }
                  //Measuring Software Startup
                  ProgrammingPointLogicTime = DateTime.Now.Subtract(autoLoginStartTime);
               }
            }

            if (Application.CurrentCulture.LCID != initialCulture)
            {
               var qac = Application.CurrentCulture.Name;
               var locFolder = new DirectoryInfo(Path.Combine(Path.Combine(AppObject.AppPath, "Localizations"), qac));
               if (!locFolder.Exists)
                  AppObject.AppConfig = new clsApplicationConfiguration(null, false, true);
               ApplicationIcon = GetApplicationIcon(AppObject);
            }

            AppObject.TranslationConfig = new TranslationConfiguration(Application.CurrentCulture.Name);

            if (!loginProcessData.ForceFullSplashScreen && !string.IsNullOrEmpty(loginProcessData.UserName))
            {
               //We don't need the Splash screen if we have login information and we have the right flag on.
               if (!string.IsNullOrEmpty(loginProcessData.Password) || AppObject.AppConfig.AllowBlankPassword)
               {
                  //If the splash screen hasn't already been closed...
                  if (!AppObject.VendorMode && !m_bIsSilentMode && !m_bIsColdStartHelper)
                  {
                     ApplicationLoading.ShowSplashScreen(ApplicationIcon, AppObject.AppConfig.ApplicationName, AppObject.AppConfig.DefaultApplicationLoadingImage);
                  }
                  showFullSplashScreen = false;
               }
            }

            //Authenticate the user
            if (perform_login_logic)
            {
               AuthenticateUserInfo autoInfo = new AuthenticateUserInfo(AppObject, AuthApplications.Centerpoint, !m_bIsSilentMode);
               ProgrammingPoints.AuthenticateUser(autoInfo);
               if (autoInfo.AuthenticationAction == AuthenticateUserActions.DontAuthenticateUserAndUseState)
               {
                  SplashScreenLoginResult = autoInfo.LoginState;
               }
               else
               {
                  if (showFullSplashScreen)
                  {
                     switch (ShowSplashScreen(AppObject, ApplicationIcon, operateLocalDatabaseOnly, AppObject.SkipLocalDataAccessInitialization, ProgrammingPoints, autoInfo.BackgroundSyncSupported, loginProcessData.SkipSync, out var CustomDBUpdate, loginProcessData))
                     {
                        case DialogResult.Cancel:
                           return;
                        case DialogResult.Abort:
                           RunAutoloader(true, CustomDBUpdate, AppObject, AppObject.User.UserName, AppObject.User.Password, QuotingAppUI);
                           return;
                        case DialogResult.No:
                           RunAutoloader(false, CustomDBUpdate, AppObject, AppObject.User.UserName, AppObject.User.Password, QuotingAppUI);
                           return;
                     }
                  }
                  else
                  {
                     SplashBusinessLogic sbl = new SplashBusinessLogic(AppObject.RemoteDataAccess,
                                                                       AppObject.AppConfig,
                                                                       operateLocalDatabaseOnly,
                                                                       AppObject.SkipLocalDataAccessInitialization,
                                                                       AuthApplications.Centerpoint,
                                                                       false,
                                                                       loginProcessData.SkipSync,
                                                                       null,
                                                                       loginProcessData.UserName,
                                                                       loginProcessData.Password,
                                      //Add retail or non-retail flag
                                                                       ((loginProcessData.LocalMode && !m_bIsSilentMode) || (m_bIsColdStartHelper && AppObject.AppConfig.RunInRetailMode)),
                                                                       string.Empty,
                                                                       null,
                                                                       false,
                                                                       autoInfo.BackgroundSyncSupported,
                                                                       AppObject, ProgrammingPoints);
                     sbl.skipCheckForUpdate = loginProcessData.SkipCheckForUpdates;
                     sbl.skipSyncUserAndUpdateLocal = loginProcessData.SkipSyncUserAndUpdateLocal;
                     sbl.skipSyncMachineID = loginProcessData.SkipSyncMachineID;
                     sbl.skipLocalUserSync = loginProcessData.SkipLocalUserSync;
                     sbl.AllowBackgroundAutoloader = true;

                     sbl.LoginThread(null);
                     SplashScreenLoginResult = (m_bIsColdStartHelper ? LoginState.LoginPass : sbl.ReturnLoginState);

                     if (m_bIsSilentMode && !m_bIsColdStartHelper)
                     {
                        if (SplashScreenLoginResult == LoginState.FailNoLogin) ErrorLogging.WriteToErrorLog(sbl.Error);
                        Environment.Exit(0);
                     }

                     if (SplashScreenLoginResult != LoginState.LoginPass)
                     {
                        string MessageToDisplay = null;
                        switch (SplashScreenLoginResult)
                        {
                           case LoginState.Cancel:
                              RunAutoloader(true, sbl.CustomDBUpdate, AppObject, AppObject.User.UserName, AppObject.User.Password, QuotingAppUI);
                              return;

                           case LoginState.Retry:
                              RunAutoloader(false, sbl.CustomDBUpdate, AppObject, AppObject.User.UserName, AppObject.User.Password, QuotingAppUI);
                              return;

                           case LoginState.concurentSessionNoBackgroundSync:
                              MessageToDisplay = CenterpointMainResources.Strings.FailedToLogInToServerRemoteConnectionCouldNotBeEstablishedIfThisProblemPersistsContactYourSystemAdministrator;
                              break;

                           case LoginState.AlreadyLoggedIn:
                              MessageToDisplay = CenterpointMainResources.Strings.YouMayOnlyHaveASingleSessionOpenAtATime;
                              break;

                           case LoginState.IncompatibleVersion:
                              MessageToDisplay = SplashBusinessLogic.BuildIncompatibleVersionMessage();
                              break;

                           case LoginState.LocalDatabaseCorrupt:
                              MessageToDisplay = !string.IsNullOrEmpty(appConfigPreInit.SDFCorruptionHandlingMessage)
                                                    ? appConfigPreInit.SDFCorruptionHandlingMessage
                                                    : CenterpointMainResources.Strings.UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator;
                              break;

                           case LoginState.LoginFail:
                              MessageToDisplay = CenterpointMainResources.Strings.UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator;
                              break;

                           default:
                              if (!loginProcessData.SkipAuthentication)
                              {
                                 MessageToDisplay = CenterpointMainResources.Strings.UnableToLogInVerifyThatTheUsernameAndPasswordAreCorrectAndTryToLogInAgainIfThisProblemPersistsContactYourSystemAdministrator;
                                 if (sbl.Error != null && sbl.Error.Message != new Exception().Message)
                                 {
                                    MessageToDisplay += Environment.NewLine + Environment.NewLine;
                                    MessageToDisplay += "Error details: " + sbl.Error.Message;
                                 }
                              }
                              break;
                        }

                        if (MessageToDisplay != null)
                        {
                           if (!m_bIsSilentMode)
                              ZALDETIABox.Show(MessageToDisplay, AppObject.AppConfig.ApplicationName, MessageBoxButtons.OK, SystemIcons.Error);
                           return;
                        }
                     }
                     AppObject.InitializeLocalSyncThreadOptions(sbl.LocalSyncThreadOptions);
                  }
               }

               if (string.IsNullOrEmpty(QuotingPreferences.PrefsTranslationXml))
               {
                  QuotingPreferences.PrefsTranslationXml = AppObject.GetTranslationXml(true); //set this once, it's used in frmPreferences
               }
               if (string.IsNullOrEmpty(QuotingPreferences.GCsTranslationXml))
               {
                  QuotingPreferences.GCsTranslationXml = AppObject.GetTranslationXml(false);	//set this once, it's used in frmPreferences
               }

               LimitedActionsList limitedActionsList = new LimitedActionsList();
               if ((AppObject.User != null) && AppObject.User.Manufacturer)
               {
                  #region Limited Actions
                  string actionGroup = "none";
                  string limitedActionsGroupName = "LimitedActionsGroup";
                  for (int i = 1; i < 6; i++)
                  {
                     if (AppObject.User.ValidateSecurity(limitedActionsGroupName + i))
                     {
                        actionGroup = limitedActionsGroupName + i;
                        break;
                     }
                  }
                  AppObject.CreateRemoteDataAccessSQL();
                  limitedActionsList = AppObject.RemoteDataAccessSQL.GetAllLimitedActionInformation(actionGroup);
                  //query for data manager version filter rules, needed in EmployerMain & EmployerEdit
                  AppObject.InitializedVersionFilterRules();
                  #endregion
               }

               #region Add Limited Actions checkboxes
               perform_login_logic = ProgrammingPoints.AfterLoginForAddLimitedActions
                                           (new AfterLoginForAddLimitedActionsInfo(
                                                                                       AppObject.User,
                                                                                       limitedActionsList,
                                                                                       m_bIsSilentMode,
                                                                                       SplashScreenLoginResult
                                                                                   ));
               #endregion
            }

            if (!AppObject.User.Manufacturer)
               AppObject.LocalDataAccess.ClearAllLocks();

            //Load localized branding now that the customer has been resolved
            if (AppObject.AppConfig.UseApplicationBranding &&
                !AppObject.User.ValidateSecurity("ABP_" + AppObject.AppConfig.ApplicationBrandingPrefix))
            {
               AppObject.AppConfig.ReInitialize(AppObject.AppConfig.OverridePath, true);
               ApplicationIcon = AppObject.AppConfig.ApplicationIconActual;
            }

            //show EULA splash screen if EULA has never been accepted
            if (perform_login_logic && FormEULA.CheckAndShowEULA(AppObject) == false)
            {
               perform_login_logic = false;
               Environment.Exit(Convert.ToInt32(clsAuthenticate.SyncAllInternalUsersExitCodes.UserDeclinedEULA));
            }

            //now open the main form unless the login did not succeed
            if (perform_login_logic)
            {
               if (AppObject.User.Manufacturer || AppObject.VendorMode || !AppObject.AppConfig.UseTouchQuoteForWindowsApplication)
                  QuotingAppUI = QuotingApplicationUI.CenterPoint;
               else if (AppObject.User.ValidateSecurity("UseTouchQuoteForWindowsAndCenterpointApplications"))
               {
                  //command-line argument has the priority
                  if (QuotingAppUI == QuotingApplicationUI.Unspecified)
                  {
                     if (AppObject.User.ValidateSecurity("DefaultQuotingApplicationIsTouchQuote"))
                        QuotingAppUI = QuotingApplicationUI.TouchQuoteForWindows;
                     else
                        QuotingAppUI = QuotingApplicationUI.CenterPoint;
                  }
               }
               else if (AppObject.User.ValidateSecurity("UseTouchQuoteForWindowsApplication"))
                  QuotingAppUI = QuotingApplicationUI.TouchQuoteForWindows;
               else
                  QuotingAppUI = QuotingApplicationUI.CenterPoint;
               //keep switching between the user interfaces while one asks for another
               QuotingApplicationUI? nextQuotingAppUI = QuotingAppUI;
               do
               {
                  if (nextQuotingAppUI == QuotingApplicationUI.CenterPoint)
                     nextQuotingAppUI = RunMainForm(appPath, AppObject, ProgrammingPoints, ApplicationIcon, SplashScreenLoginResult, retailLoginBeginTime, ProgrammingPointLogicTime);
                  else
                     nextQuotingAppUI = RunTouchQuoteForWindowsMainForm(AppObject, ProgrammingPoints);
               }
               while (nextQuotingAppUI != null);
            }
            else
               Application.Exit();
         }
         catch (Exception ex)
         {
            switch (ex.Message)
            {
               case "Invalid Authentication":
                  if (m_bIsSilentMode) break;
                  ZALDETIABox.Show(CenterpointMainResources.Strings.AccessDenied,
                                 CenterpointMainResources.Strings.TheUsernameAndPasswordEnteredAreInvalid, MessageBoxButtons.OK);
                  break;
               case "DiagnosticsError":
                  if (m_bIsSilentMode) break;
                  ZALDETIABox.Show(CenterpointMainResources.Strings.ExceptionOccur + ex.InnerException.Message,
                    CenterpointMainResources.Strings.Warning, MessageBoxButtons.OK);
                  break;
               default:
                  //unhandled exception
                  DoCatchUnhandledException(ex, false);
                  break;
            }
         }
      }
      #endregion
      #region ShowSplashScreen
      private static DialogResult ShowSplashScreen(clsApplicationObject appObject, Icon applicationIcon, bool logOffApplication, bool isTerminalSession, AProgrammingPoints programmingPoints, bool backgroundSyncSupported, bool skipSync, out bool customDBUpdate, AlternateLoginProcessData loginProcessData)
      {
         using (SplashScreen splashForm = new SplashScreen(appObject, applicationIcon, logOffApplication, isTerminalSession, AuthApplications.Centerpoint, programmingPoints, backgroundSyncSupported))
         {
            splashForm.AllowBackgroundAutoloader = true;
            splashForm.SkipSync = skipSync;
            splashForm.SetTitleBar = String.Format(SplashResources.Strings.TitleBarText, appObject.AppConfig.ApplicationName);
				if (!String.IsNullOrEmpty(loginProcessData.UserName) && !String.IsNullOrEmpty(loginProcessData.Password))
				   splashForm.AutoLogin(loginProcessData.UserName, loginProcessData.Password);

            DialogResult splashResult = splashForm.ShowDialog();
            appObject.InitializeLocalSyncThreadOptions(splashForm.LocalSyncThreadOptions);
            customDBUpdate = splashForm.CustomDBUpdate;

            return splashResult;
         }
      }
      #endregion

      #region RunAutoloader
      /// <summary>
      /// Starts the Autoloader process.
      /// </summary>
      internal static void RunAutoloader(bool runAutoLoader, bool bUpdateCustomDB,
                         clsApplicationObject AppObject, string UserName, string Password,
                         QuotingApplicationUI QuotingAppUI)
      {
         CenterpointStatic.RunAutoLoader(runAutoLoader, bUpdateCustomDB, AppObject, UserName, Password, QuotingAppUI);
      }
      #endregion
      #region Run TouchQuote Main Form
      internal static QuotingApplicationUI? RunTouchQuoteForWindowsMainForm(clsApplicationObject AppObject, AProgrammingPoints ProgrammingPoints)
      {
         if(!AppObject.User.Manufacturer)
            AppObject.DataAccess = AppObject.LocalDataAccess;

         FormTouchQuoteAssessments tqForm = new FormTouchQuoteAssessments();
         tqForm.InitializeForTouchQuote(AppObject, ProgrammingPoints);
         tqForm.ShowDialog();
         return tqForm.NextQuotingAppUI;
      }
      #endregion
      #region RunMainForm
      internal static QuotingApplicationUI? RunMainForm(string AppPath, clsApplicationObject AppObject,
                  AProgrammingPoints ProgrammingPoints, Icon ApplicationIcon, LoginState SplashScreenLoginResult,
                  DateTime retailLoginStartTime, TimeSpan ProgrammingPointLogicTime)
      {
         // As for TouchQuote: a dealer works on the local data (a manufacturer's is the remote SQL one, set at login).
         if(!AppObject.User.Manufacturer)
            AppObject.DataAccess = AppObject.LocalDataAccess;

         Form1 oForm1 = new Form1(AppPath, AppObject, ProgrammingPoints, ApplicationIcon, SplashScreenLoginResult,
            m_bIsColdStartHelper, retailLoginStartTime, ProgrammingPointLogicTime);
         Application.Run(oForm1);
         oForm1.UnwireStaticEvents();
         return oForm1.NextQuotingAppUI;
      }
      #endregion

      #region AutoloaderLockFileCheckShouldStopCP

      internal static bool AutoloaderLockFileCheckShouldStopCP()
      {

         FileInfo oFileInfo = new FileInfo(Assembly.GetExecutingAssembly().Location);

         if (File.Exists(oFileInfo.DirectoryName + SERVICE_LOCK_FILE))
         {
            if (File.GetLastWriteTime(oFileInfo.DirectoryName + SERVICE_LOCK_FILE).AddMinutes(2) > DateTime.Now)
            {
               return true;
            }
         }

         //time limit to prevent the centerpoint app from being blocked for hours if the autoloader fails for some reason
         if (TerminalServer.IsTerminalSession() && File.Exists(oFileInfo.DirectoryName + @"\AUTOLOADER_LOCK"))
         {
            if (File.GetLastWriteTime(oFileInfo.DirectoryName + @"\AUTOLOADER_LOCK").AddHours(1) > DateTime.Now)
            {
               return true;
            }
         }

         return false;
      }
      #endregion

      #region timer to kill CP
      internal static void oShutdownTimer_Tick(object sender, EventArgs e)
      {
         Process.GetCurrentProcess().Kill();
      }
      #endregion

      #region unhandled exception and thread exception
      static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
      {
         DoCatchUnhandledException(e.ExceptionObject, e.IsTerminating);
      }

      static void Application_ThreadException(object sender, ThreadExceptionEventArgs e)
      {
         DoCatchUnhandledException(e.Exception, false);
      }

      /// <summary>
      /// This function gets called when there is an exception that is not handled.
      /// </summary>
      private static void DoCatchUnhandledException(object ExceptionObject, bool forceSilentMode)
      {
         Exception exception = ExceptionObject as Exception;

         if (!m_bIsSilentMode | forceSilentMode)
         {
            System.String exceptionText = null;

            if (exception != null)
            {
               if (exception is System.Threading.Tasks.TaskCanceledException)
                  ErrorLogging.WriteToErrorLog(exception);
               else
               {
                  try
                  {
                     ShowUnhandledExceptionForm(exception);
                  }
                  catch (System.TypeLoadException ex)
                  {
                     //Try to show the standard form, but fall back to the message box
                     exceptionText = CenterpointMainResources.Strings.ThereWasAnErrorLoadingApplicationFilesRunAutoloaderToEnsureTheFilesAreUpToDate
                                     + Environment.NewLine + ex.Message
                                     + Environment.NewLine + ex.Source
                                     + Environment.NewLine + ex.StackTrace
                                     + Environment.NewLine + exception.Message
                                     + Environment.NewLine + exception.Source
                                     + Environment.NewLine + exception.StackTrace;
                  }
                  catch (System.IO.FileNotFoundException ex)
                  {
                     //Try to show the standard one again, but fall back to the message box
                     exceptionText = CenterpointMainResources.Strings.AnApplicationFileCouldNotBeFoundRunAutoloaderToEnsureTheFilesAreUpToDate
                                     + Environment.NewLine + ex.Message
                                     + Environment.NewLine + ex.Source
                                     + Environment.NewLine + ex.StackTrace
                                     + Environment.NewLine + exception.Message
                                     + Environment.NewLine + exception.Source
                                     + Environment.NewLine + exception.StackTrace;
                  }
                  catch (Exception ex)
                  {
                     //Try to show the standard one again, but fall back to the message box
                     exceptionText = CenterpointMainResources.Strings.AnUnexpectedErrorHasOccurredTheStandardErrorFormCouldNotDisplay
                                     + Environment.NewLine + ex.Message
                                     + Environment.NewLine + ex.Source
                                     + Environment.NewLine + ex.StackTrace
                                     + Environment.NewLine + exception.Message
                                     + Environment.NewLine + exception.Source
                                     + Environment.NewLine + exception.StackTrace;
                  }
               }
            }
            else if (ExceptionObject != null)
            {
               exceptionText = CenterpointMainResources.Strings.AnUnexpectedErrorHasOccurred +
                               Environment.NewLine + ExceptionObject;
            }
            else
            {
               exceptionText = CenterpointMainResources.Strings.AnUnexpectedErrorHasOccurred;
            }

            if (!String.IsNullOrEmpty(exceptionText))
            {
               MessageBox.Show(exceptionText);
            }
         }
         else if (exception != null)
         {
            ErrorLogging.WriteToErrorLog(exception);
         }
      }

      private static void ShowUnhandledExceptionForm(System.Exception Exception)
      {
         ErrorHandler UnandledExceptionForm = new ErrorHandler(Exception);
         UnandledExceptionForm.ShowDialog();
         UnandledExceptionForm.Dispose();
      }
      #endregion

      #region Misc helper functions

      private static Icon GetApplicationIcon(clsApplicationObject AppObject)
      {
         Icon retIcon = null;

         if (AppObject.AppConfig.UseApplicationBranding)
         {
            retIcon = AppObject.AppConfig.ApplicationIconActual;
         }

         if (retIcon == null && File.Exists(AppObject.AppConfig.ApplicationIcon))
         {
            try
            {
               retIcon = new Icon(AppObject.AppConfig.ApplicationIcon);
            }
            catch
            {
               retIcon = null;
            }
         }

         if (retIcon == null)
         {
            retIcon = WeltaRia.Properties.Resources.DefaultIcon;
         }

         AppObject.AppConfig.ApplicationIconActual = retIcon;

         return retIcon;
      }

      private static string GetAuthServer(string[] args)
      {
         foreach (string s in args)
            if (s.Trim().ToLower().StartsWith(NamedPipesCredentialsExchangeServer.CommandLineParamName))
               return s.Trim().ToLower().Substring(NamedPipesCredentialsExchangeServer.CommandLineParamName.Length);
         return null;
      }

      private static UserInfo ObtainCredentials(string server)
      {
         NamedPipesCredentialsExchangeClient client = new NamedPipesCredentialsExchangeClient();
         return client.ReadData(server, 10000);
      }

      #endregion
   }
}
