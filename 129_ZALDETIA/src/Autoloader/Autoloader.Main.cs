/*
 * Runs the client update launcher from start to finish. It parses positional and keyword
 * arguments, can fetch credentials over a named pipe, and builds one Autoloader whose
 * oAutoloaderLib handles logging, configuration, manifests and server records. It then decides
 * whether to download updates, hand off to the updater, or just launch the target application. The
 * steps run in a fixed order: culture, server-folder guard, loader construction, optional delay,
 * service or background setup, single-instance wait, config parse, login, .NET check, manifest
 * setup, prompt, throttling and the update run, and many of them can exit early with an integer
 * code. Shared state sits in the loader and in statics such as m_bRunFromBaseCamp,
 * m_bUsingThrottling, oThrottlingTimer and bIsUpdateCompleted, and a finally block cleans up
 * service objects and the no-logins file whenever Main exits.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Reflection;
using System.Security.Cryptography;
using System.ServiceProcess;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Credentials;
using UserInfo = ZALDETIA.AutoloaderLib.Credentials.UserInfo;
using ZALDETIA.AutoloaderLib.Shared;
using ZALDETIA.AutoloaderLib.Versioning;



namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        #region Static Main

        /// <summary>
        /// Returns the process exit code. Early returns in this method: -1 when run from the server
        /// folder; 1 on errors, a bad config or a failed handoff; 2 after an updater handoff; 3
        /// when another instance is still running; 4 on login failure or an expired password; 5
        /// when there are no updates; 6 on cancel, postpone, a low-space refusal or the
        /// background-download path; 8 when throttled; 9 when .NET can't be installed
        /// non-interactively. A non-zero iResponse from manifest setup is returned as is. Any other
        /// path ends with oStatus.ExitCode.
        /// </summary>
        public static int Main(string[] args) //Params: username, pass, autoloaded app, further switches
        {
            // Called before any form or message box is created, so every dialog shown in this run
            // picks up visual styles.
            Application.EnableVisualStyles();

            // Application value that is passed to LaunchApplication and compared against
            // APP_BC_RUN, NONE, PPEDITOR, BOMGENERATOR and AUTOLOADERSERVICE; it can be filled
            // from config if no argument sets it.
            string sAutoloadApp = "";
            // Filled through ref by IsAutoloaderRunning and used to name the still-running
            // instance in the timeout message.
            string sAutoloadWorkOrder = "";
            string strLogData = "";
            // Becomes true only when SetupManifestFiles reports updates; CheckForPKOnlyUpdates may
            // set it back to false.
            bool bUpdatesAvailable = false;
            // True only when no arguments at all were given; such runs always go through the login
            // dialog and accept updates without a prompt.
            bool bLaunchedManually = false;
            // Set through ref by ParseConfigFile; when true, the manifest stage runs even with an
            // empty connection string.
            bool bSkipUpdates = false;
            string sUsername = "";
            // Replaced by pipe credentials when a pipe name is given, and by the loader's values
            // after an interactive login.
            string sPassword = "";

            //Initialize variables grouping as many switch variable initializations as we can
            bool bCommandLineMode = false;
            // Scheduled-task runs can trigger the terminal-services shutdown step, download all
            // localization entries, and are refused a .NET install.
            bool bScheduledTask = false;
            // Copied to the library only on the two prompt branches below, just before the update
            // runs.
            bool bCustomDBUpdate = false;
            // Vendor mode, like service mode, forces the launch target to NONE.
            bool bVendorMode = false;
            // Manual launches and both prompt branches also set this, so the prompt is shown at
            // most once.
            bool bAlwaysAcceptAvailableUpdate = false;
            // Combined later with the library's SkipAutoloader setting and service mode to decide
            // whether Autoloader self-updates are skipped.
            bool bSkipAutoloaderUpdates = false;
            // Passed to the library and also causes all localization entries to be downloaded.
            bool bRunningOnTermServer = false;
            // The library setting can also turn this on, but the request is always logged and
            // cleared before use.
            bool bUpdateNativeImages = false;
            bool bRandomizeStartTime = false;
            // Handed straight to the library as CommandLineValidateCacheTotalFileSize.
            bool bValidateCacheTotalFileSize = false;

            // Stays empty unless an argument starts with the pipe parameter prefix; a non-empty
            // value means credentials come from the pipe instead of the command line.
            string sCredentialsPipeName = string.Empty;

            // Tells LaunchApplication and the updater which UI to start afterwards; it stays
            // Unspecified unless one of the two run keywords is given, and if both appear the
            // later argument wins.
            QuotingApplicationUI eAppToStartOnUpdate = QuotingApplicationUI.Unspecified;

            //Enable TLS 1.2 be default for all SSL connections
            ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;

            // The cases chain upward with goto, so each count fills every lower slot. For example,
            // with {"user1","pw","X","1"} the default case jumps to case 3 (app "X"), then case 2
            // (password "pw"), then case 1 (user "user1").
            switch( args.Length )
            {
                // With no arguments nothing else is read, and the switch loop below does not run
                // either.
                case 0:
                    bLaunchedManually = true;
                    break;
                case 1:
                    sUsername = args[0];
                    break;
                case 2:
                    sPassword = args[1];
                    goto case 1;
                case 3:
                    sAutoloadApp = args[2];
                    goto case 2;
                default:
                    goto case 3;
            }
            // Switch parsing starts at index 3, so the first three slots are never read as
            // switches. Indices 3, 4, 6 and 7 also carry positional meanings; index 5 is read only
            // as a keyword.
            for( int i = 3; i < args.Length; i++ )
            {
                // Empty arguments are skipped entirely, so a caller can leave a positional slot
                // blank and keep its default of false.
                if( !string.IsNullOrEmpty(args[i]) )
                {
                    //positional switches
                    if( i == 3 )
                    {
                        // Only the exact text "1" after trimming counts as true. Index 3 is the
                        // first argument read, so nothing has been set before it.
                        bCommandLineMode = (args[3].Trim() == "1");
                    }
                    // The positional checks assign rather than OR, so a "0" at index 4, 6 or 7
                    // clears a flag that a keyword at an earlier index had set.
                    if( i == 4 )
                    {
                        bCustomDBUpdate = (args[4].Trim() == "1");
                    }
                    if( i == 6 )
                    {
                        bAlwaysAcceptAvailableUpdate = (args[6].Trim() == "1");
                    }
                    if( i == 7 )
                    {
                        bSkipAutoloaderUpdates = (args[7].Trim() == "1");
                    }

                    // Keyword switches are compared after trimming and lowercasing and may appear
                    // at any index from 3 on. Each match ORs into its flag, so their order and any
                    // repeats don't matter.
                    string strArgument = args[i].Trim().ToLower();
                    bCommandLineMode |= (strArgument == "silentmode");
                    bScheduledTask |= (strArgument == "--scheduledtask");
                    bCustomDBUpdate |= (strArgument == "customdbupdate");
                    bVendorMode |= (strArgument == "vendormode");
                    bAlwaysAcceptAvailableUpdate |= (strArgument == "skipuserinteractionui");
                    bSkipAutoloaderUpdates |= (strArgument == "skipcheckforautoloaderupdates");
                    bUpdateNativeImages |= (strArgument == "updatenativeimages");
                    bRunningOnTermServer |= (strArgument == "terminalserver");
                    bRandomizeStartTime |= (strArgument == "randomizestarttime");
                    bValidateCacheTotalFileSize |= (strArgument == "validatecachetotalfilesize");

                    // The prefix is matched against the lowercased text, and the pipe name is the
                    // rest of that lowercased text; for example, the prefix followed by "AbC"
                    // yields the pipe name "abc".
                    if( strArgument.StartsWith(NamedPipesCredentialsExchangeServer.CommandLineParamName) )
                    {
                        sCredentialsPipeName = strArgument.Substring(NamedPipesCredentialsExchangeServer.CommandLineParamName.Length);
                    }

                    // Within one argument only one of the two targets can match; across arguments
                    // each match overwrites the earlier one.
                    if( strArgument == "runcenterpoint" )
                    {
                        eAppToStartOnUpdate = QuotingApplicationUI.CenterPoint;
                    }
                    else if( strArgument == "runtouchquote" )
                    {
                        eAppToStartOnUpdate = QuotingApplicationUI.TouchQuoteForWindows;
                    }
                }
            }

            // Compared after invariant upper-casing, so any casing of the argument matches. The
            // static flag set here later blocks .NET installs and is stored in the performance
            // record.
            if( sAutoloadApp.ToUpperInvariant() == APP_BC_RUN )
            {
                m_bRunFromBaseCamp = true;
            }

            // Declared outside the try so the finally block can dispose them and reach the loader
            // whichever path exits.
            FileSystemWatcher oServiceWatcher = null;
            System.Timers.Timer oServiceHealthTimer = null;
            Autoloader oLoader = null;

            try
            {
                // The pipe exchange runs before the loader exists, so any error text is held here
                // and posted to the log once logging is available.
                string sExceptionDescription = "";

                UserInfo oProtectedCreds;
                // When a pipe name is given, the pipe's credentials always replace command-line
                // ones. A null result or any exception leaves both empty, which sends a non-silent
                // run to the login dialog.
                if( !string.IsNullOrEmpty(sCredentialsPipeName) )
                {
                    try
                    {
                        oProtectedCreds = ObtainCredentials(sCredentialsPipeName);
                        if( oProtectedCreds != null )
                        {
                            sUsername = oProtectedCreds.UserName;
                            sPassword = oProtectedCreds.Password;
                        }
                        else
                        {
                            sUsername = string.Empty;
                            sPassword = string.Empty;
                        }
                    }
                    catch( Exception e )
                    {
                        sExceptionDescription = e.ToString();
                        sUsername = string.Empty;
                        sPassword = string.Empty;
                    }
                }

                // Root directory is the folder holding this executable.
                string strApplicationRootDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

                // Receives log text from SetPreferredCulture; it is posted only after the loader
                // exists.
                string strCultureLogData = string.Empty;

                //set the AutoloaderLib culture... do this here before and Autoloader object is created or calls
                //into the AutoloaderLib are made because they risk TerminateAutoloader calls and some error
                //handling needs to not be completely broken for that to work
                SetPreferredCulture(strApplicationRootDir, out strCultureLogData);

                // A marker file in the executable's folder stops the run with -1 before any loader
                // is built. Silent runs show no message, and nothing is logged because logging
                // isn't set up yet.
                if( new FileInfo(strApplicationRootDir + "\\check.ontheserver").Exists )
                {
                    string strText = "Autoloader can only be run from a client directory.";
                    if( !bCommandLineMode )
                    {
                        MessageBox.Show(strText, "Error - Autoloader.exe");
                    }
                    return -1;
                }

                string strManifestData = string.Empty;
                // Filled by SetupManifestFiles and later passed to PerformUpdates together with
                // strManifestData.
                AutoloaderSectionsThatCanFail eSectionsThatCanFail = AutoloaderSectionsThatCanFail.None;
                bool bRunningFromService = false;
                string sDatabaseServer = null;
                // Fills both values through ref. The database server found here is what the loader
                // is built with, and the service flag is applied to the loader further down.
                CheckForServiceConfig( ref bRunningFromService, ref sDatabaseServer );
                // From here on all logging goes through oLoader.oAutoloaderLib, which is why the
                // culture and pipe messages above were held back until now.
                oLoader = new Autoloader(sDatabaseServer);
                oLoader.oAutoloaderLib.PostMessageToLogFile("Autoloader.exe is launched " +
                (bLaunchedManually ? "manually" : "programatically") + ".", "Autoloader.Main", false);
                if( !string.IsNullOrEmpty(strCultureLogData) )
                {
                    oLoader.oAutoloaderLib.PostMessageToLogFile(strCultureLogData, "AutoloaderLib.GetInterfaceCulture", false);
                }
                if( !string.IsNullOrEmpty(sExceptionDescription) )
                {
                    oLoader.oAutoloaderLib.PostMessageToLogFile(sExceptionDescription, "Autoloader.Main", false);
                }

                // Delays the whole run once, before any server contact; the rest of Main waits for
                // it.
                if( bRandomizeStartTime )
                {
                    // A single random byte gives 256 steps. value/255 falls in [0,1], times 30
                    // gives minutes, times 60,000 gives milliseconds; for example byte 51 → 0.2 →
                    // 6 minutes → 360,000 ms, and byte 255 → 1,800,000 ms, well inside int range.
                    RandomNumberGenerator rand = RandomNumberGenerator.Create();
                    byte[] rand_bytes = new byte[1];
                    rand.GetBytes(rand_bytes);
                    double dDelayedStartTimeMinutes = rand_bytes[0] / 255.0;

                    //30.0 = the maximum number of minutes to randomize wait
                    dDelayedStartTimeMinutes = dDelayedStartTimeMinutes * 30.0;

                    oLoader.oAutoloaderLib.PostMessageToLogFile("Randomization of start time is enabled and will start in " +
                    dDelayedStartTimeMinutes.ToString("00.00") + " minutes.", "Autoloader.Main", false);

                    // Blocks the main thread; no UI exists yet, so nothing is shown during the
                    // wait.
                    Thread.Sleep((int)((double)dDelayedStartTimeMinutes * (double)60.0 * (double)1000.0));

                    oLoader.oAutoloaderLib.PostMessageToLogFile("Randomization wait time complete.",
                    "Autoloader.Main", false);
                }

                // Either the config or the switch can request native images, but the flag is
                // always reset to false right after logging, so nothing later sees it set.
                bUpdateNativeImages |= oLoader.oAutoloaderLib.UpdateNativeImages;
                if( bUpdateNativeImages )
                {
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Configuration settings or command line arguments specify that native images should be updated, but the feature has been deprecated. Native images will not be processed.",
                    "Autoloader.Main", false);
                    bUpdateNativeImages = false;
                }

                //ensure if there is no post updated launch application specified on the command line, 
                //it is taken from the config file
                if( string.IsNullOrEmpty(sAutoloadApp) && !string.IsNullOrEmpty(oLoader.oAutoloaderLib.SystemToLaunchAfterRunning) )
                {
                    // The config value is used only when the command line gave no application, so
                    // an explicit argument always wins.
                    sAutoloadApp = oLoader.oAutoloaderLib.SystemToLaunchAfterRunning;
                }

                // Set before the background-download check and the login, both of which read
                // IsSilentMode and RunningFromService.
                oLoader.IsSilentMode = bCommandLineMode;
                oLoader.RunningFromService = bRunningFromService;
                oLoader.SkipAutoloaderUpdates = bSkipAutoloaderUpdates;
                oLoader.oAutoloaderLib.RunningOnTermSever = bRunningOnTermServer;
                oLoader.oAutoloaderLib.CommandLineValidateCacheTotalFileSize = bValidateCacheTotalFileSize;

                // Service and vendor runs have no application to start, so the target becomes NONE
                // whatever the arguments or config say.
                if( bRunningFromService | bVendorMode )//service mode - no UI - no application to open
                {
                    sAutoloadApp = NONE;
                }

                // Later drives the PPEDITOR/BOMGENERATOR check and is logged when the update
                // prompt is shown.
                oLoader.m_sApplicationType = sAutoloadApp;

                // Only scheduled tasks with ForceTerminalServicesShutdown configured create the
                // no-logins file; the finally block removes it whenever Main exits.
                if( bScheduledTask && oLoader.oAutoloaderLib.ForceTerminalServicesShutdown )
                {
                    CreateNoLoginsFile(oLoader);

                    WarnAndShutDownTerminalServicesCP(oLoader);
                }

                // Set when .NET can't be brought up to date or the OS is unsupported; the run then
                // skips the prompt and sets oResult to No.
                bool bSkipDownloads = false;
                // A single status window is shared by the cancel watcher, PerformUpdates and the
                // final exit code, and its Canceled flag is polled between stages.
                AutoloaderStatus oStatus = new AutoloaderStatus(oLoader.oAutoloaderLib.BrandingConfiguration,
                oLoader.ImageDirectory, oLoader.oAutoloaderLib.ShowCancelButton);

                try
                {
                    // In service mode, creating a file named Cancel in the root directory cancels
                    // through oStatus. The heartbeat file is written now and again every 60,000 ms
                    // (one minute) by the timer; both objects are disposed in finally.
                    if( oLoader.RunningFromService )
                    {
                        oServiceWatcher = new FileSystemWatcher(oLoader.RootDirectory, "Cancel");
                        oServiceWatcher.Created += new FileSystemEventHandler(oStatus.CancelAutoloader);
                        oServiceWatcher.EnableRaisingEvents = true;
                        oLoader.UpdateHeartbeatFile();

                        oServiceHealthTimer = new System.Timers.Timer();
                        oServiceHealthTimer.Elapsed += new System.Timers.ElapsedEventHandler(oLoader.tmrHeartbeat_Tick);
                        oServiceHealthTimer.Interval = 60000;
                        oServiceHealthTimer.Enabled = true;
                    }
                    else if( oLoader.oAutoloaderLib.CheckForBackgroundDownload(bScheduledTask ||
                    oLoader.IsSilentMode) )
                    {
                        //base camp style of autoloader only operation
                        if( !string.IsNullOrEmpty(sUsername) && !string.IsNullOrEmpty(sPassword) )
                        {
                            // Launches only when both user name and password are known.
                            LaunchApplication(sAutoloadApp, sUsername, sPassword, true,
                            eAppToStartOnUpdate);
                        }
                        // The background-download path always ends here with 6, whether or not the
                        // application was launched.
                        return 6;
                    }
                    // A cancel may already have arrived through the service watcher.
                    if( oStatus.Canceled )
                    {
                        return 6;
                    }

                    //give it some time to finish
                    int nMillisSlept = 0;
                    // Polls once a second while another instance is found, for at most
                    // ProcessCleanUpTime milliseconds; for example, a value of 5,000 allows five
                    // waits. The loop ends early as soon as no instance is found.
                    while( IsAutoloaderRunning(ref sAutoloadWorkOrder, sDatabaseServer) &&
                    nMillisSlept < ProcessCleanUpTime )
                    {
                        nMillisSlept = nMillisSlept + 1000;
                        Thread.Sleep(1000);
                    }

                    // Checked once more after the wait; if an instance is still running, the run
                    // ends with 3 after a message, a log entry and SendFailureEmailIfRequired.
                    if( IsAutoloaderRunning(ref sAutoloadWorkOrder, sDatabaseServer) )
                    {
                        strLogData = sAutoloadWorkOrder +
                        " is still running. You can only run one copy of the application at a time. Check to see if you have another copy of the application running or if the application failed to close properly. Contact your administrator if you cannot access your application.";
                        if( !bCommandLineMode )
                        {
                            MessageBox.Show(string.Format(ZALDETIA.AutoloaderLib.Resources.Strings.ProcessIsStillRunning,
                            sAutoloadWorkOrder), "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }

                        oLoader.oAutoloaderLib.PostMessageToLogFile(strLogData, "Autoloader.Main", true);
                        oLoader.oAutoloaderLib.SendFailureEmailIfRequired(strLogData);
                        return 3;
                    }
                }
                catch( Exception ex )
                {
                    // This catch covers only service setup, the background-download check and the
                    // instance wait; errors there end with 1.
                    strLogData = AutoloaderUpdaterLib.GetExceptionErrorMessage(ex);
                    oLoader.oAutoloaderLib.PostMessageToLogFile(ex.Message, ex.Source, true);

                    if( !bCommandLineMode )
                    {
                        AutoloaderError.Show();
                    }

                    oLoader.oAutoloaderLib.SendFailureEmailIfRequired(strLogData);
                    return 1;
                }

                // Runs after the instance wait and may set bSkipUpdates, which lets manifest setup
                // run without a connection string.
                oLoader.oAutoloaderLib.ParseConfigFile(oLoader.ConfigFileDirectory, ref bSkipUpdates);

                if( oStatus.Canceled )//the cancel button was hit right as we were starting up
                {
                    return 6;
                }

                DialogResult oResult;

                try
                {
                    // The login dialog is used when there were no arguments, or when the run isn't
                    // silent and either credential is missing. Silent runs with missing
                    // credentials take the stored-credentials branch.
                    if( bLaunchedManually || (
                    (!oLoader.IsSilentMode) && (string.IsNullOrEmpty(sUsername) || string.IsNullOrEmpty(sPassword)) ) )
                    {
                        // Called with empty strings. Afterwards the loader's Username and Password
                        // supply the values used for launching and for the updater.
                        oResult = oLoader.DoLogin(string.Empty, string.Empty);
                        // No ends the run with 4, Cancel with 6; any other result counts as a
                        // successful login.
                        if( oResult == DialogResult.No )
                        {
                            if( !oLoader.IsSilentMode )
                            {
                                MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.InvalidUsernameOrPassword,
                                "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            oLoader.oAutoloaderLib.PostMessageToLogFile(ERROR_MESSAGE_USER_LOGIN_UNSUCCESSFUL,
                            "Autoloader.Main", false);
                            return 4;
                        }
                        else if( oResult == DialogResult.Cancel )
                        {
                            return 6;
                        }
                        else//login successful
                        {
                            // Password expiry is checked only when the server version is at least
                            // this threshold; for example, a server at exactly 3.5.3029.24 is
                            // checked and one at 3.5.3029.23 is not.
                            Version oServerAPIversion = ApplicationVersioning.CreateVersionFromText("3.5.3029.24");
                            if( ApplicationVersioning.VersionGreaterThanOrEqualTo(ApplicationVersioning.ServerVersion,
                            oServerAPIversion) )
                            {
                                // Expired means strictly before today, so an expiry date equal to
                                // today still passes.
                                if( oLoader.PasswordExpirationDate < DateTime.Today )
                                {
                                    if( !oLoader.IsSilentMode )
                                    {
                                        MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.PasswordExpired,
                                        "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                    }
                                    oLoader.oAutoloaderLib.PostMessageToLogFile(
                                    "Password has expired", "Autoloader.Main", true);
                                    return 4;
                                }
                            }
                            // Copies the loader's session ID into the library after an interactive
                            // login.
                            oLoader.oAutoloaderLib.SessionID = oLoader.SessionID;
                        }
                        sUsername = oLoader.Username;
                        sPassword = oLoader.Password;
                    }
                    else
                    {
                        // Try to login once with stored credentials, then try again if that fails
                        if(
                        (oLoader.DoLogin(sUsername, sPassword) != DialogResult.OK)
                        && oLoader.DoLogin(sUsername, sPassword) != DialogResult.OK
                         )
                        {
                            // Reached only after two non-OK DoLogin results. The second call
                            // happens only when the first is not OK, because && stops as soon as
                            // its first operand is false.
                            if( !bCommandLineMode )
                            {
                                MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.InvalidUsernameOrGeneralNetworkError,
                                "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            oLoader.oAutoloaderLib.PostMessageToLogFile(ERROR_MESSAGE_AUTO_LOGIN_UNSUCCESSFUL,
                            "Autoloader.Main", true);
                            oLoader.oAutoloaderLib.SendFailureEmailIfRequired(ERROR_MESSAGE_AUTO_LOGIN_UNSUCCESSFUL);
                            return 4;
                        }
                        else
                        {
                            // With stored credentials, expiry is enforced only in silent mode; an
                            // interactive run with stored credentials continues past an expired
                            // date.
                            Version oServerAPIversion = ApplicationVersioning.CreateVersionFromText("3.5.3029.24");

                            if( ApplicationVersioning.VersionGreaterThanOrEqualTo(ApplicationVersioning.ServerVersion,
                            oServerAPIversion) )
                            {
                                if( oLoader.IsSilentMode && (oLoader.PasswordExpirationDate < DateTime.Today) )
                                {
                                    oLoader.oAutoloaderLib.PostMessageToLogFile(
                                    "Password has expired", "Autoloader.Main", true);
                                    return 4;
                                }
                            }
                        }
                    }
                }
                catch( Exception ex )
                {
                    // Any exception during login ends with 1 after logging the message, type and
                    // stack trace.
                    strLogData = "Exception has occurred: " + ex.Message + Environment.NewLine + ex.GetType().ToString() +
                    Environment.NewLine + ex.StackTrace;
                    oLoader.oAutoloaderLib.PostMessageToLogFile(strLogData, "Autoloader.Main", true);
                    if( !bCommandLineMode )
                    {
                        AutoloaderError.Show();
                    }
                    oLoader.oAutoloaderLib.SendFailureEmailIfRequired(strLogData);
                    return 1;
                }

                //Dot net updates
                DotNetVersionData dotnetVersionData;
                bool bOperatingSystemUnsupported;
                // There are three outcomes: an update is required, the OS is unsupported, or
                // nothing needs doing; the out values from this one call choose between them.
                if( oLoader.oAutoloaderLib.CheckDotNetUpdateRequired(out dotnetVersionData, out bOperatingSystemUnsupported) )
                {
                    // This groups as (bCommandLineMode | bScheduledTask) || m_bRunFromBaseCamp, so
                    // any of the three ends the run with 9 instead of attempting an interactive
                    // install.
                    if( bCommandLineMode | bScheduledTask || m_bRunFromBaseCamp )
                    {
                        oLoader.oAutoloaderLib.PostMessageToLogFile(string.Format(
                        "A new .NET version {0} needs to be installed. However, we are running in silent mode or as a scheduled task or from base camp. The new version of .NET cannot be installed.",
                        dotnetVersionData.TargetVersion), "Autoloader.Main", true);
                        return 9;
                    }

                    // The install result is checked again rather than assumed. A failed install
                    // only skips downloads; the launch still happens later.
                    UpdateDotNetVersion(dotnetVersionData, oLoader.ImageDirectory, oLoader.oAutoloaderLib);

                    if( !oLoader.oAutoloaderLib.DotNetVersionInstalled(dotnetVersionData) )
                    {
                        oLoader.oAutoloaderLib.PostMessageToLogFile(
                        "New .NET version was not installed. Skipping updates", "Autoloader.Main", false);
                        bSkipDownloads = true;
                    }
                }
                else if( bOperatingSystemUnsupported )
                {
                    // Downloads are skipped afterwards and the run continues to the launch step.
                    oLoader.oAutoloaderLib.PostMessageToLogFile(string.Format(
                    "This operating system {0} is no longer supported. The dot net framework cannot be installed. Autoloader will now exit.",
                    Environment.OSVersion.Version.ToString()), "Autoloader.Main", false);

                    if( !bCommandLineMode )
                    {
                        MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.ThisOperatingSystemIsNoLongerSupported,
                        "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.None);
                    }

                    bSkipDownloads = true;
                }
                else
                {
                    oLoader.oAutoloaderLib.PostMessageToLogFile("No new versions of .NET where detected",
                    "Autoloader.Main", false);
                }


                // Another cancel checkpoint before localization and manifest work.
                if( oStatus.Canceled )
                {
                    return 6;
                }

                // Only scheduled tasks and terminal-server runs fetch every localization entry.
                if( bScheduledTask | bRunningOnTermServer )
                {
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Downloading localization DB entries",
                    "Autoloader.Main", false);
                    oLoader.oAutoloaderLib.DownloadAllLocalizationDBEntries();
                }

                // Manifest setup needs either bSkipUpdates from the config or a non-empty
                // connection string; otherwise the config is treated as invalid and the run ends
                // with 1.
                if( bSkipUpdates || oLoader.oAutoloaderLib.Connection_String.Length > 0 )
                {
                    int iResponse = 0;

                    // The library takes the user and machine IDs as strings before manifest setup
                    // uses them.
                    oLoader.oAutoloaderLib.User_ID = oLoader.UserID.ToString();
                    oLoader.oAutoloaderLib.MachineID = oLoader.m_gMachineID.ToString();

                    // Autoloader self-updates are skipped if the config, service mode, or the
                    // index-7 or keyword switch asks for it.
                    bool SkipAutoloaderEnabled = (oLoader.oAutoloaderLib.SkipAutoloader || 
                                                 oLoader.RunningFromService || 
                                                 oLoader.SkipAutoloaderUpdates);

                    // Packed as object[] in this order: status window, current culture, silent
                    // flag.
                    object[] oParams = new object[] { oStatus, Thread.CurrentThread.CurrentCulture, oLoader.IsSilentMode }; 

                    // The first argument is true for manual launches or any non-zero CacheRole. A
                    // true result means updates exist; false with iResponse 0 carries on with no
                    // updates.
                    if( oLoader.oAutoloaderLib.SetupManifestFiles(
                    (bLaunchedManually || oLoader.oAutoloaderLib.CacheRole != 0), 
                    SkipAutoloaderEnabled, 
                    ref iResponse, 
                    ref strManifestData,
                    ref eSectionsThatCanFail, 
                    oParams) )
                    {
                        bUpdatesAvailable = true;
                    }
                    else
                    {
                        // A non-zero iResponse becomes the exit code directly; the value 9 also
                        // logs the disabled message and shows it when interactive.
                        if( iResponse != 0 )
                        {
                            if( iResponse == 9 )
                            {
                                oLoader.oAutoloaderLib.PostMessageToLogFile(
                                ZALDETIA.AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, "Autoloader.Main",
                                false);
                                if( !bCommandLineMode )
                                {
                                    MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.AutoloaderDisabledMessage, 
                                    "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.None);
                                }
                            }

                            return iResponse;
                        }
                    }
                }
                else
                {
                    if( !bCommandLineMode )
                    {
                        MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.ThereAreNoValidConfigFiles, "Autoloader",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    oLoader.oAutoloaderLib.PostMessageToLogFile(ERROR_MESSAGE_INVALID_AUTOLOADER_CONFIG_FILE,
                    "Autoloader.Main", true);
                    return 1;
                }
                if( oStatus.Canceled )
                {
                    return 6;
                }
                // The prompt and performance-data steps run only when the .NET and OS checks did
                // not set bSkipDownloads.
                if( !bSkipDownloads )
                {
                    // Manual launches never prompt: they accept and mark acceptance.
                    if( bLaunchedManually )
                    {
                        oResult = DialogResult.OK;
                        bAlwaysAcceptAvailableUpdate = true;
                    }
                    else
                    {
                        // For PPEDITOR or BOMGENERATOR targets in an interactive run with updates,
                        // CheckForPKOnlyUpdates decides whether the updates still count; false
                        // turns this into the no-updates path.
                        if( (oLoader.m_sApplicationType.ToUpperInvariant() == PPEDITOR || oLoader.m_sApplicationType.ToUpperInvariant() == BOMGENERATOR) && bUpdatesAvailable && (!bCommandLineMode) )
                        {
                            bUpdatesAvailable = CheckForPKOnlyUpdates(oLoader);
                        }

                        // Accepts without prompting when there is nothing to update, when silent,
                        // or when acceptance was already requested.
                        if( (!bUpdatesAvailable) || bCommandLineMode || bAlwaysAcceptAvailableUpdate )
                        {
                            oResult = DialogResult.OK;
                        }
                        else
                        {
                            oLoader.oAutoloaderLib.PostMessageToLogFile(
                            "Autoloader was launched by the following application: " + oLoader.m_sApplicationType,
                            "Autoloader.Main", false);
                            if( bUpdatesAvailable )
                            {
                                // Searches running processes for a name containing this text (an
                                // ordinal, case-sensitive substring test); the result picks
                                // between the two prompt forms.
                                string strServiceName = "BaseCampService";
                                bool bIsBaseCampInstalled = false;
                                Process[] processes = Process.GetProcesses();

                                foreach( Process p in processes )
                                {
                                    if( p.ProcessName.Contains(strServiceName) )
                                    {
                                        bIsBaseCampInstalled = true;
                                        break;
                                    }
                                }

                                // If that process is running and the config does not bypass it, an
                                // existing AutoloaderFiles folder under the root accepts without
                                // asking; that folder is removed near the end of non-service runs.
                                if( (!oLoader.oAutoloaderLib.BypassBaseCamp) && bIsBaseCampInstalled )
                                {
                                    if( Directory.Exists(Path.Combine(oLoader.RootDirectory, "AutoloaderFiles")) )
                                    {
                                        oResult = DialogResult.OK;
                                    }
                                    else
                                    {
                                        // A config-level AlwaysAcceptAvailableUpdate skips the
                                        // form; otherwise the form's countdown uses
                                        // DownloadNowButtonTimerSeconds.
                                        if( !oLoader.oAutoloaderLib.AlwaysAcceptAvailableUpdate )
                                        {
                                            FormUpdatesAvailable f = new FormUpdatesAvailable(
                                            oLoader.oAutoloaderLib.DownloadNowButtonTimerSeconds);
                                            f.Text = ZALDETIA.AutoloaderLib.Resources.Strings.UpdatesAvailable;
                                            if( oLoader.oAutoloaderLib.ApplicationIconActual != null )
                                            {
                                                f.Icon = oLoader.oAutoloaderLib.ApplicationIconActual;
                                            }
                                            oResult = f.ShowDialog();
                                            f.Dispose();
                                        }
                                        else
                                        {
                                            oResult = DialogResult.OK;
                                        }

                                        // Declining deletes and then recreates the
                                        // download-request file. Its path is RootDirectory with
                                        // the file name appended directly, with no separator
                                        // added.
                                        if( oResult == DialogResult.No )
                                        {
                                            if( File.Exists(oLoader.RootDirectory +
                                            oLoader.oAutoloaderLib.BaseCampDownloadRequestedFilename) )
                                            {
                                                File.Delete(oLoader.RootDirectory +
                                                oLoader.oAutoloaderLib.BaseCampDownloadRequestedFilename);
                                            }

                                            File.Create(oLoader.RootDirectory +
                                            oLoader.oAutoloaderLib.BaseCampDownloadRequestedFilename);
                                        }
                                    }
                                    // Both branches pass the custom DB flag on and mark
                                    // acceptance.
                                    oLoader.oAutoloaderLib.CustomDBUpdate = bCustomDBUpdate;
                                    bAlwaysAcceptAvailableUpdate = true;
                                }
                                else
                                {
                                    // Same pattern as above, using the other form and
                                    // UpgradeButtonTimerSeconds.
                                    if( !oLoader.oAutoloaderLib.AlwaysAcceptAvailableUpdate )
                                    {
                                        UpdatesAvailable f = new UpdatesAvailable(
                                        oLoader.oAutoloaderLib.UpgradeButtonTimerSeconds);
                                        f.Text = ZALDETIA.AutoloaderLib.Resources.Strings.UpdatesAvailable;
                                        if( oLoader.oAutoloaderLib.ApplicationIconActual != null )
                                        {
                                            f.Icon = oLoader.oAutoloaderLib.ApplicationIconActual;
                                        }
                                        oResult = f.ShowDialog();
                                        f.Dispose();
                                    }
                                    else
                                    {
                                        oResult = DialogResult.OK;
                                    }
                                    oLoader.oAutoloaderLib.CustomDBUpdate = bCustomDBUpdate;
                                    bAlwaysAcceptAvailableUpdate = true;
                                }
                            }
                            else
                            {
                                oResult = DialogResult.No;
                            }
                        }
                    }

                    // Runs whenever downloads weren't skipped, whatever the prompt result was.
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Process Performance Data: " +
                    oLoader.oAutoloaderLib.ProcessPerformanceData.ToString(), "Autoloader.Main", false);
                    if( oLoader.oAutoloaderLib.ProcessPerformanceData )
                    {
                        oLoader.oAutoloaderLib.PostMessageToLogFile("Performance Data Web Services URL: " +
                        oLoader.oAutoloaderLib.PerformanceDataURL, "Autoloader.Main", false);
                        string sProcessPerformanceDataFail = string.Empty;
                        int performanceDataRecordsProcessed = 0;
                        Guid performanceDataInstallGuid = new Guid();
                        List<string> performanceDataComputersProcessed = null;
                        // Uses the executable's folder rather than RootDirectory, along with the
                        // configured URL and the branding application name.
                        ProcessPerformanceData(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location),
                        oLoader.oAutoloaderLib.PerformanceDataURL, oLoader.oAutoloaderLib.BrandingConfiguration.ApplicationName,
                        out sProcessPerformanceDataFail, out performanceDataRecordsProcessed,
                        out performanceDataInstallGuid, out performanceDataComputersProcessed);
                        oLoader.oAutoloaderLib.PostMessageToLogFile("Performance Data InstallGuid: " +
                        performanceDataInstallGuid.ToString(), "Autoloader.Main", false);
                        if( !string.IsNullOrEmpty(sProcessPerformanceDataFail) )
                        {
                            oLoader.oAutoloaderLib.PostMessageToLogFile(
                            "Process Performance Data FAIL: " + sProcessPerformanceDataFail,
                            "Autoloader.Main", false);
                        }
                        else
                        {
                            oLoader.oAutoloaderLib.PostMessageToLogFile("Process Performance Data success",
                            "Autoloader.Main", false);
                            oLoader.oAutoloaderLib.PostMessageToLogFile("Performance Data Record Count Processed: " +
                            performanceDataRecordsProcessed.ToString(), "Autoloader.Main", false);
                            // Names are joined with ", " and the Substring drops only the last
                            // character. For example, A and B give "…Processed: A, B," and an
                            // empty list gives "…Processed:".
                            string sPerformanceDataRecordList = "Performance Data Record List Processed: ";
                            if( performanceDataComputersProcessed != null && performanceDataComputersProcessed.Count > 0 )
                            {
                                foreach( string s in performanceDataComputersProcessed )
                                {
                                    sPerformanceDataRecordList = sPerformanceDataRecordList + s + ", ";
                                }
                            }
                            oLoader.oAutoloaderLib.PostMessageToLogFile(
                            sPerformanceDataRecordList.Substring(0, sPerformanceDataRecordList.Length - 1),
                            "Autoloader.Main", false);
                        }
                    }
                }
                else
                {
                    // Skipped downloads go straight to the launch-without-updates branch below.
                    oResult = DialogResult.No;
                }

                // Four outcomes follow: OK with updates runs the update; Cancel with updates
                // postpones with 6; OK without updates returns 5; No launches directly. Any other
                // combination falls through to cleanup.
                if( oResult == DialogResult.OK && bUpdatesAvailable )
                {
                    // Both settings files under the root are removed before updating.
                    if( File.Exists(oLoader.RootDirectory + "\\oConfigSettings.txt") )
                    {
                        File.Delete(oLoader.RootDirectory + "\\oConfigSettings.txt");
                    }

                    if( File.Exists(oLoader.RootDirectory + "\\oSpecialConfigSettings.txt") )
                    {
                        File.Delete(oLoader.RootDirectory + "\\oSpecialConfigSettings.txt");
                    }

                    oLoader.oAutoloaderLib.PostMessageToLogFile("Autoloader.exe is accepted by user.",
                    "Autoloader.Main", false);

                    // Starts as the generic warning and is passed by ref, so IsEnoughDiskSpace can
                    // replace the text shown.
                    string strText = ZALDETIA.AutoloaderLib.Resources.Strings.LowSpaceWarning;

                    if( !oLoader.oAutoloaderLib.IsEnoughDiskSpace(oLoader.m_oMachineInfo, ref strText) )
                    {
                        DialogResult oDS_Result = DialogResult.Cancel;
                        // Silent runs continue despite low space; in an interactive run, Cancel
                        // ends with 6.
                        if( !oLoader.IsSilentMode )
                        {
                            oDS_Result = MessageBox.Show(strText, "Autoloader", MessageBoxButtons.OKCancel,
                            MessageBoxIcon.Warning);
                        }
                        else
                        {
                            oDS_Result = DialogResult.OK;
                        }
                        if( oDS_Result == DialogResult.Cancel )
                        {
                            return 6;
                        }
                    }

                    // When the manifest has Autoloader updates, the manifests are deleted and the
                    // updater is started with the original arguments, then the run returns 2.
                    // Service runs and APP_BC_RUN targets return 2 without starting it.
                    if( oLoader.oAutoloaderLib.CheckManifestNode(NodeTypes.AutoloaderUpdates) )
                    {
                        oLoader.oAutoloaderLib.DeleteManifests(true);

                        if( (!bRunningFromService) && (sAutoloadApp.ToUpperInvariant() != APP_BC_RUN) )
                        {
                            oLoader.oAutoloaderLib.PostMessageToLogFile(
                            "AutoloaderUpdater is being launched to update Autoloader.", "Autoloader.Main", false);
                            InitiateAutoloaderUpdater(bScheduledTask, sUsername, sPassword,
                            sAutoloadApp, bCommandLineMode, bVendorMode, eAppToStartOnUpdate);
                        }
                        return 2;
                    }
                    // new Guid(string) throws FormatException on a malformed MachineID, which the
                    // outer catch turns into exit code 1.
                    if( oLoader.oAutoloaderLib.UseMachineIDForCustomDBUpdates )
                    {
                        oLoader.m_gMachineID = new Guid(oLoader.oAutoloaderLib.MachineID);
                    }

                    // Both URLs are plain concatenations of RemoteServer1 and a service path; no
                    // separator is inserted.
                    oLoader.UpdateServer = oLoader.oAutoloaderLib.RemoteServer1 + oLoader.oAutoloaderLib.AutoloaderService;
                    oLoader.AuthenticateServer = oLoader.oAutoloaderLib.RemoteServer1 + oLoader.oAutoloaderLib.SecureService;

                    // Last cancel checkpoint before throttling and the session record.
                    if( oStatus.Canceled )
                    {
                        return 6;
                    }

                    // Returns the container and, through out, the correlation file path, which is
                    // handed back to WritePerformanceObject after the run.
                    string sCorrelationFilepath;
                    m_oAutoloaderPerformanceDataContainer =
                    AutoloaderPerformanceData.GetPerformanceObject(oLoader.RootDirectory, oLoader.UserID,
                    out sCorrelationFilepath, oLoader.oAutoloaderLib.DataAccessModule.IsInternalUser);

                    //Throttling
                    const long THROTTLING_INTERVAL = (((1000 * 60) * 60) / 6); //check 6 times an hour
                    DataAccessManager oAMDataAccessUpdateDBVersioning = new DataAccessManager();

                    bool bThrottleUsersOnly = false;
                    bool bIsExceptionClient = false;
                    string sThrottlingEmailBodyText = string.Empty;

                    // Fills the two client flags, the email text and the static m_bUsingThrottling
                    // through ref.
                    oLoader.oAutoloaderLib.GetThrottleInfo(oLoader.SessionID, ref bIsExceptionClient,
                    ref m_bUsingThrottling, ref bThrottleUsersOnly, ref sThrottlingEmailBodyText);

                    // Without throttling, no throttle record or timer is created and updates go
                    // ahead.
                    if( m_bUsingThrottling )
                    {
                        // The period is 1000·60·60/6 = 600,000 ms, i.e. 10 minutes.
                        long lStartTimer = THROTTLING_INTERVAL;

                        // If the username is internal, user can bypass being thrown out, else check for exceptions, else check count and refuse, else allow to proceed and let them update
                        if( !oLoader.oAutoloaderLib.IsUserInternal(oLoader.UserID) )
                        {
                            // If the environment specified is an exception to being throttled 
                            // OR the max throttling count is not exceeded, perform updates
                            if( bIsExceptionClient )
                            {
                                // Exception clients are allowed, and so is everyone when
                                // bThrottleUsersOnly is false; only non-internal, non-exception
                                // users under bThrottleUsersOnly are refused.
                                oLoader.oAutoloaderLib.PostMessageToLogFile(
                                "Throttling is enabled with a client exception.  Environment is allowed to autoload.",
                                "Autoloader.Main", false);
                                //Immediatly check for updates and then check for new updates on intervals
                                oLoader.oAutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord(oLoader.UpdateServer,
                                oLoader.SessionID, Convert.ToString(oLoader.m_gMachineID),
                                Convert.ToInt32(Progress.Start));
                                // A due time of 0 runs ThrottlingTimer at once with oLoader as
                                // state, then every lStartTimer ms. Storing the timer in a field
                                // keeps a reference, since an unreferenced System.Threading.Timer
                                // can be garbage-collected.
                                oThrottlingTimer =
                                new System.Threading.Timer(new TimerCallback(ThrottlingTimer), oLoader, 0, lStartTimer);
                            }
                            else if( !bThrottleUsersOnly )//not a throttling exception
                            {

                                oLoader.oAutoloaderLib.PostMessageToLogFile(
                                "Throttling is enabled, max throttling count not exceeded.  Environment is allowed to autoload.",
                                "Autoloader.Main", false);
                                //Immediatly check for updates and then check for new updates on intervals
                                oLoader.oAutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord(oLoader.UpdateServer,
                                oLoader.SessionID, Convert.ToString(oLoader.m_gMachineID),
                                Convert.ToInt32(Progress.Start));
                                oThrottlingTimer =
                                new System.Threading.Timer(new TimerCallback(ThrottlingTimer), oLoader, 0, lStartTimer);
                            }
                            else
                            {
                                // A refused run shows the busy message when interactive, logs,
                                // sends the throttling mail and returns 8.
                                if( !bCommandLineMode )
                                {
                                    MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.TheServerIsBusy,
                                    "Autoloader", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                                }
                                oLoader.oAutoloaderLib.PostMessageToLogFile(
                                "Updates available.  Throttling is enabled and max throttling count has been exceeded.  Environment is NOT allowed to autoload.",
                                "Autoloader.Main", true);
                                oLoader.oAutoloaderLib.SendMailForThrottling(sThrottlingEmailBodyText,
                                "Updates available.  Throttling is enabled and max throttling count has been exceeded.  Environment is NOT allowed to autoload.");
                                return 8;
                            }
                        }
                        else
                        {
                            // Internal users skip the exception and count checks entirely but
                            // still get the record and the timer.
                            oLoader.oAutoloaderLib.PostMessageToLogFile(
                            "Throttling is enabled.  Internal user bypasses throttling.  Environment is allowed to autoload.",
                            "Autoloader.Main", false);
                            //Immediatly check for updates and then check for new updates on intervals
                            oLoader.oAutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord(oLoader.UpdateServer,
                            oLoader.SessionID, Convert.ToString(oLoader.m_gMachineID),
                            Convert.ToInt32(Progress.Start));
                            oThrottlingTimer = new System.Threading.Timer(
                            new TimerCallback(ThrottlingTimer), oLoader, 0, lStartTimer);
                        }
                    }

                    // PerformUpdates takes a single object so it fits the WaitCallback used by
                    // QueueUserWorkItem. It receives the status window, manifest text, sections
                    // that can fail and this thread's culture, in that order.
                    object[] oParams = new object[] { oStatus, strManifestData, eSectionsThatCanFail,
                    Thread.CurrentThread.CurrentCulture};
                    // Start time for both the server session record and the local performance
                    // record.
                    DateTime sessionstart = DateTime.Now;
                    oLoader.oAutoloaderLib.InsertAutoloaderSession(oLoader.UpdateServer, oLoader.SessionID,
                    oLoader.UserID, oLoader.m_gMachineID, sessionstart);

                    // Silent runs update on this thread. Interactive runs queue the work on the
                    // thread pool and block in the modal status dialog until it closes.
                    if( bCommandLineMode )
                    {
                        oLoader.PerformUpdates(oParams);
                    }
                    else
                    {
                        oStatus.ShowBaseCampLink = oLoader.oAutoloaderLib.UserCanInstallBaseCamp();
                        ThreadPool.QueueUserWorkItem(oLoader.PerformUpdates, oParams);
                        oStatus.ShowDialog();

                        // After the dialog closes, waits one second at a time, up to
                        // ProcessCleanUpTime, for UICreated.
                        int nMillisSlept = 0;
                        while( (!oStatus.UICreated) && nMillisSlept < ProcessCleanUpTime )
                        {
                            nMillisSlept = nMillisSlept + 1000;
                            Thread.Sleep(1000);
                        }
                    }

                    // Stamped after the updates finish in either mode; the session is closed with
                    // the loader's final progress status.
                    DateTime sessionend = DateTime.Now;
                    oLoader.oAutoloaderLib.UpdateAutoloaderSession(oLoader.UpdateServer, oLoader.SessionID,
                    oLoader.m_eAutoloaderProgressStatus, sessionend);
                    // Sends the update records the loader collected during PerformUpdates.
                    oLoader.oAutoloaderLib.InsertAutoloaderServerSideRecords(oLoader.m_lAutoloaderUpdateRecords);
                    // Save Autoloader performance data                
                    AutoloaderDownloadPerformanceData itemToAdd = new AutoloaderDownloadPerformanceData
                    {
                        StartTime = sessionstart,
                        EndTime = sessionend,
                        AutoloaderDownloadSize = Convert.ToDouble(
                        (oLoader.m_oDownloadInfo.TotalFilesKBFromCache +
                        oLoader.m_oDownloadInfo.TotalFilesKBFromWebServices).ToString("#0.00")),
                        AutoloaderDownloadAvgTransferRate = Convert.ToDouble(
                        oLoader.m_oDownloadInfo.CurrentAvgTransferRate.ToString("#0.00")),
                        RunningFromService = oLoader.RunningFromService,
                        TotalsFilesKBFromCache = Convert.ToDouble(
                        oLoader.m_oDownloadInfo.TotalFilesKBFromCache.ToString("#0.00")),
                        TotalsFilesKBFromWebServices = Convert.ToDouble(
                        oLoader.m_oDownloadInfo.TotalFilesKBFromWebServices.ToString("#0.00")),
                        CacheType = oLoader.oAutoloaderLib.GetCacheType(), RunFromBaseCamp = m_bRunFromBaseCamp,
                        RunWithUI = !oLoader.IsSilentMode, TotalChunks = oLoader.m_oDownloadInfo.TotalChunks,
                        IsBinaryPatch = null
                    };
                    // Each size and rate above is formatted "#0.00" and parsed back, rounding to
                    // two decimals; for example, 1234.567 KB becomes 1234.57.
                    m_oAutoloaderPerformanceDataContainer.Add(itemToAdd);
                    // Saved to the correlation path from GetPerformanceObject, using the
                    // configured day count.
                    AutoloaderPerformanceData.WritePerformanceObject(
                    oLoader.RootDirectory, sCorrelationFilepath, m_oAutoloaderPerformanceDataContainer,
                    oLoader.oAutoloaderLib.SaveBaseCampFilesForXDays);

                    // When the profile folder is used as the temp dir, the handoff must succeed or
                    // the run ends with 1 before launching.
                    if( oLoader.oAutoloaderLib.UseProfileFolderForTempDir )
                    {
                        if( !oLoader.PerformHandoffToTerminalServicesStartupLogic() )
                        {
                            return 1;
                        }
                    }

                    if( !bCommandLineMode )
                    {
                        // Only interactive runs check the dialog result; a non-OK result is
                        // logged, but the application still launches.
                        if( oStatus.StatusResult != DialogResult.OK )
                        {
                            oLoader.oAutoloaderLib.PostMessageToLogFile(
                            "Autoloader.exe is either aborted by user or something has crashed", "Autoloader.Main",
                            true);
                        }
                    }

                    // m_bAutoloaderPreventLogin is a static field; when it is set, the launch
                    // below gets false as its fourth argument.
                    if( m_bAutoloaderPreventLogin )
                    {
                        oLoader.oAutoloaderLib.SkipAutoloaderAfterUpdate = false;
                    }

                    LaunchApplication(sAutoloadApp, sUsername, sPassword,
                    oLoader.oAutoloaderLib.SkipAutoloaderAfterUpdate, eAppToStartOnUpdate);
                }
                else if( (oResult == DialogResult.Cancel) && bUpdatesAvailable )
                {
                    // The user chose to "Log In Without Updating"
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Autoloader.exe is postponed by user.",
                    "Autoloader.Main", false);
                    // The user postponed the update, so nothing is launched and the run ends with
                    // 6.
                    return 6;
                }
                else if( (oResult == DialogResult.OK) && (!bUpdatesAvailable) )
                {
                    // Same handoff rule as on the update path.
                    if( oLoader.oAutoloaderLib.UseProfileFolderForTempDir )
                    {
                        if( !oLoader.PerformHandoffToTerminalServicesStartupLogic() )
                        {
                            return 1;
                        }
                    }

                    oLoader.oAutoloaderLib.PostMessageToLogFile("No updates available.", "Autoloader.Main", false);
                    if( !bCommandLineMode )
                    {
                        // Interactive runs only show a message when launched manually or with no
                        // target; otherwise they launch the target with true.
                        if( bLaunchedManually || string.IsNullOrEmpty(sAutoloadApp) )
                        {
                            MessageBox.Show(ZALDETIA.AutoloaderLib.Resources.Strings.NoUpdatesAvailable, "Autoloader",
                            MessageBoxButtons.OK, MessageBoxIcon.None);
                        }
                        else
                        {
                            LaunchApplication(sAutoloadApp, sUsername, sPassword, true,
                            eAppToStartOnUpdate);
                        }
                    }
                    else
                    {
                        //console only program case
                        if( sAutoloadApp.ToUpperInvariant() == AUTOLOADERSERVICE )
                        {
                            // Silent runs targeting AUTOLOADERSERVICE start that Windows service
                            // on the local machine ("."); other silent targets launch nothing.
                            ServiceController controller = new ServiceController();
                            controller.MachineName = ".";
                            controller.ServiceName = "FENMERO Autoloader Service";
                            controller.Start();
                        }
                    }
                    // Returns before the AutoloaderFiles cleanup below, so that folder stays in
                    // place on this path.
                    return 5;
                }
                else if( oResult == DialogResult.No )
                {
                    // Covers a declined prompt and skipped downloads; after launching, control
                    // falls through to cleanup and the status exit code.
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Autoloader Updates skipped.", "Autoloader.Main", false);
                    LaunchApplication(sAutoloadApp, sUsername, sPassword, true, eAppToStartOnUpdate);
                }
                // Non-service runs delete the AutoloaderFiles folder recursively, which also
                // affects the accept-without-asking test on the next run.
                string sTempDirectoryCheck = Path.Combine(oLoader.RootDirectory, "AutoloaderFiles");
                if( (!oLoader.RunningFromService) && Directory.Exists(sTempDirectoryCheck) )
                {
                    Directory.Delete(sTempDirectoryCheck, true);
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Cleared local AutoloaderFiles cache",
                    "Autoloader.Main", false);
                }

                // Reached after an update or a No result; the status window's ExitCode becomes the
                // process result.
                return oStatus.ExitCode;
            }
            catch( Exception ex )
            {
                // Any uncaught error ends with 1. Logging needs the loader, so errors before it
                // exists only show the error dialog when interactive.
                strLogData = AutoloaderUpdaterLib.GetExceptionErrorMessage(ex);

                if( oLoader != null )
                {
                    oLoader.oAutoloaderLib.PostMessageToLogFile("Hint: you can try running AutoloaderUpdater.exe first!" +
                    Environment.NewLine + strLogData, "Autoloader.Main", true);
                }

                if( !bCommandLineMode )
                {
                    AutoloaderError.Show();
                }

                // The finally block calls this again, so on this path removal is attempted twice.
                DeleteNoLoginsFile();

                return 1;
            }
            finally
            {
                // Service related cleanup.
                if( (oLoader != null) && oLoader.RunningFromService )
                {
                    // Disposed only for service runs, the only case that creates them;
                    // DeleteServiceFiles then clears the service files in the root.
                    if( oServiceHealthTimer != null )
                    {
                        oServiceHealthTimer.Dispose();
                    }
                    if( oServiceWatcher != null )
                    {
                        oServiceWatcher.Dispose();
                    }
                    DeleteServiceFiles(oLoader.RootDirectory);
                }

                // Runs whenever Main exits, including early returns and the -1 server check, so
                // every exit tries to remove the no-logins file.
                DeleteNoLoginsFile();

                // bIsUpdateCompleted is a static field. The summary is written whenever it is
                // false and a loader exists, including ordinary early exits such as a cancel.
                if( !bIsUpdateCompleted && oLoader != null )
                {
                    oLoader.oAutoloaderLib.WriteErrorLogSummary();
                }
            }
        }

        #endregion
    }
}
