/*
 * Updates the files of the local Autoloader installation from an update server and then starts the
 * next program. Main takes credentials from a named pipe or from positional arguments, picks a
 * context from the caller name, and waits for conflicting processes in the same folder to exit. It
 * then runs StartUpdateGzip, either on its own thread in silent mode or on the thread pool behind
 * a modal form. StartUpdateGzip parses the config to find the server and fetches the file list.
 * DownloadFileUpdates gets every file whose local MD5 differs as gzip chunks into a hidden temp
 * folder, optionally sharing chunks through a cache guarded by lock files, and
 * CopyFilesToDestination installs them. The form's DialogResult then tells Main whether to launch
 * anything.
 */
namespace ZALDETIA.AutoloaderUpdater
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Text;
    using System.Net;
    using System.IO;
    using System.Globalization;
    using System.Reflection;
    using System.Windows.Forms;
    using System.Diagnostics;
    using System.Threading;
    using System.Linq;
    using System.Xml;
    using System.ServiceModel;
    using ZALDETIA.AutoloaderLib;

    using Compression = System.IO.Compression;
    using AutoloaderLib.Credentials;
    using UserInfo = ZALDETIA.AutoloaderLib.Credentials.UserInfo;
    using Resources = ZALDETIA.AutoloaderLib.Resources;

    /// <summary>Securely and efficiently updates Autoloader. When upgrading CenterPoint, TouchQuote or other applications via Autoloader, AutoloaderUpdater also downloads any required changes to Autoloader itself.</summary>
    [SupportIPCCredentials]
    public class AutoloaderUpdater : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private Label lblMessage;
        private PictureBox pbLogo;
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file and topic that the constructor registers with hpHelpProvider, so the form's
        /// help button and F1 open this page of the help file.
        /// </summary>
        private const String HELP_FILE_NAME = @"CenterPoint.chm";
        private const String HELP_FILE_TOPIC = @"CenterPoint/Logging_In_and_Updating/Autoloader_Updater.htm";

        //640kB chunk downloads could hang when behind a firewall
        private const int CHUNK_SIZE = 32768;
        /// <summary>
        /// Used twice: as the millisecond budget Main spends polling for conflicting processes, ten
        /// one-second sleeps at 10000, and as the limit handed to the named-pipe credential read in
        /// ObtainCredentials.
        /// </summary>
        private const int ProcessCleanUpTime = 10000;
        /// <summary>
        /// These file names start with a backslash because they are appended directly to a folder
        /// path that has no trailing separator, for example the executing assembly's folder plus
        /// this name gives the log path.
        /// </summary>
        private const string LogFile = @"\AutoloaderUpdater.log";
        private const string ConfigFile = @"\AutoloaderUpdater.config";
        private const string AutoloaderIPConfig = @"\AutoloaderIP.config";
        private const string EncryptedConfigFile = @"\AutoloaderUpdater.config.enc";
        /// <summary>
        /// Prefix of the per-run download folder; StartUpdateGzip appends a random file name to it
        /// under the system temp path, so two runs at the same time get separate folders.
        /// </summary>
        private const string HiddenTemporaryFolderPrefix = "ZALDETIA_temp_";

        /// <summary>
        /// Failure text filled by StartUpdateGzip and GetAutoloaderFileList; Main appends it to the
        /// failure message shown and logged when the dialog does not end with OK.
        /// </summary>
        private string ErrorMessage;
        /// <summary>
        /// Base service address, built as RemoteServer1 followed directly by AutoloaderService once
        /// the config is parsed; its ending decides UseWCF and its scheme decides the WCF security
        /// mode.
        /// </summary>
        private string UpdateServer;
        private string RemoteServer1;
        private string AutoloaderService;
        /// <summary>
        /// Folder of the running executable with a trailing backslash, set at the start of
        /// StartUpdateGzip; downloaded relative paths are joined onto it and Main uses it to find
        /// the programs it launches.
        /// </summary>
        private string ApplicationDirectory;
        private string ApplicationName;
        /// <summary>
        /// Hidden per-run download folder without a trailing separator, so relative paths with a
        /// leading backslash can be appended directly; it is emptied by DownloadFileUpdates and
        /// removed when StartUpdateGzip ends.
        /// </summary>
        private string TempDirectory;
        /// <summary>
        /// True when the update server address ends with .svc; every server call then goes through
        /// a new WCF client instead of AutoloaderWebDataAccess.
        /// </summary>
        private Boolean UseWCF;
        private bool m_bWCFHttpsViaProxy;
        /// <summary>
        /// Limit used for the WCF string and array quotas and the maximum received message size;
        /// the constructor sets 1000000 and the WCFMaxMessageSize attribute can replace it.
        /// </summary>
        private int m_iWCFMaxMessageSize;
        private int m_iWCFTimeOutMinutes;
        /// <summary>
        /// Retention Time of the LoadXML files and BZip files for BaseCamp.
        /// </summary>
        private int m_iSaveBaseCampFilesForXDays;

        /// <summary>
        /// Use to control to turn caching of the autoloader on and off
        /// </summary>
        private bool m_bAllowDataCaching;

        /// <summary>
        /// use to store the cache path
        /// </summary>
        private string m_sCachePath = string.Empty;

        /// <summary>
        /// Name of the folder that files will be cached in
        /// </summary>
        private const string AUTOLOADER_CACHE_FOLDER = "\\AutoloaderFiles";
        /// <summary>
        /// File inside of a cached folder used to version cached files
        /// </summary>
        private const string VERSION_FILE = "File.ver";
        /// <summary>
        /// Version that is stored in the version file
        /// </summary>
        private const string VERSION_FILE_VERSION = "v2:";

        /// <summary>
        /// format for a write lock file name
        /// </summary>
        private const string WRITE_LOCK_EXT = ".wlk";
        /// <summary>
        /// format for a read lock file name
        /// </summary>
        private const string READ_LOCK_EXT = ".rlk";
        /// <summary>
        /// Used to store the write lock while working with the cache
        /// </summary>
        private string m_sCacheLock = string.Empty;
        /// <summary>
        /// Counter for retry loops
        /// </summary>
        private const int LOOP_COUNTER = 5;

        /// <summary>
        /// Relative paths, each with a leading backslash, of the files downloaded and unpacked into
        /// TempDirectory during this run; CopyFilesToDestination copies exactly these entries into
        /// ApplicationDirectory.
        /// </summary>
        private List<string> m_AutloaderFiles;
        /// <summary>
        /// Proxy settings object; its settings are loaded by LoadProxySettings at the start of
        /// StartUpdateGzip, before any server call.
        /// </summary>
        private clsProxySettings m_oProxy;
        /// <summary>
        /// Kind of caller that started the run; Main sets it before the update begins, and
        /// UpdatePerformanceData adds its numeric value to the Run subtype offset.
        /// </summary>
        public AutoloaderUpdaterContext Context = AutoloaderUpdaterContext.Manual;

        /// <summary>
        /// Releases the designer components along with the form; it runs when the form is disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// boolen to determines if data caching will be used
        /// </summary>
        /// 
        private Boolean AllowDataCaching
        {
            get
            {
                // Caching is on only when the config enabled it and also named a cache directory;
                // an empty or missing CacheDirectory attribute turns caching off even when
                // AllowDataCaching is true.
                return this.m_bAllowDataCaching &&
                    !string.IsNullOrEmpty(this.m_sCachePath);
            }
        }

        /// <summary>
        /// Designer layout for a small fixed dialog without control box; the label text holds an
        /// [AppName] placeholder that SetMessageText later replaces with the configured application
        /// name.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AutoloaderUpdater));
            this.lblMessage = new System.Windows.Forms.Label();
            this.pbLogo = new System.Windows.Forms.PictureBox();
            ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).BeginInit();
            this.SuspendLayout();
            // 
            // lblMessage
            // 
            this.lblMessage.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lblMessage.AutoSize = true;
            this.lblMessage.Location = new System.Drawing.Point(54, 9);
            this.lblMessage.Margin = new System.Windows.Forms.Padding(3, 9, 3, 9);
            this.lblMessage.MaximumSize = new System.Drawing.Size(232, 0);
            this.lblMessage.MinimumSize = new System.Drawing.Size(232, 39);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(232, 39);
            this.lblMessage.TabIndex = 0;
            this.lblMessage.Text = "Autoloader is being updated; please wait for this process to finish. [AppName] wil" +
                "l start automatically when the update is complete.";
            // 
            // pbLogo
            // 
            this.pbLogo.Image = ((System.Drawing.Image)(resources.GetObject("pbLogo.Image")));
            this.pbLogo.Location = new System.Drawing.Point(12, 12);
            this.pbLogo.Name = "pbLogo";
            this.pbLogo.Size = new System.Drawing.Size(32, 32);
            this.pbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage;
            this.pbLogo.TabIndex = 1;
            this.pbLogo.TabStop = false;
            // 
            // AutoloaderUpdater
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.ClientSize = new System.Drawing.Size(298, 61);
            this.ControlBox = false;
            this.Controls.Add(this.pbLogo);
            this.Controls.Add(this.lblMessage);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "AutoloaderUpdater";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Autoloader Updater";
            ((System.ComponentModel.ISupportInitialize)(this.pbLogo)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>Initializes a new instance of the AutoloaderUpdater class which is used to quickly and securely apply updates to Autoloader.</summary>
        public AutoloaderUpdater()
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            
            // The help provider shows a fixed topic of the help file for this form; the help
            // button only appears because the form has no minimize or maximize box.
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);


            // Default size limit for WCF messages and arrays, used until the config supplies
            // WCFMaxMessageSize.
            this.m_iWCFMaxMessageSize = 1000000;

            //variable initialization
            ErrorMessage = "";
            UpdateServer = "";
            RemoteServer1 = "";
            AutoloaderService = "";
            ApplicationDirectory = "";
            // Default name put into the label if the config has no ApplicationName attribute.
            ApplicationName = "ParadigmPlus";
            TempDirectory = string.Empty;

            m_oProxy = new clsProxySettings();
            // Starts empty for each form; DownloadFileUpdates adds an entry for every file that
            // was successfully unpacked.
            m_AutloaderFiles = new List<string>();

            //default value for m_iSaveBaseCampFilesForXDays
            this.m_iSaveBaseCampFilesForXDays = 5;  // same as DEF_TIME_TO_SAVE_BASE_CAMP_FILES; duplicate constant to prevent conflict with ParadigmPlus
        }

        /// <summary>This is main function that is called when AutoloaderUpdater is executed.</summary>
        /// <param name="args">A string array that can contain the arguments.  The first argument args[0] should be the username currently logged into CenterPoint</param>
        public static void Main(string[] args)
        {
            // Visual styles have to be enabled before any message box or form is created, which is
            // why this comes first.
            Application.EnableVisualStyles();

            // Locals default to a visible, unscheduled, manual run with no caller, so missing
            // arguments leave these values in place.
            String conflictingProcessName = "";
            String sMessage = "";

            Boolean bSilentMode = false;
            String strWindowsUser = String.Empty;
            String strWindowsPassword = String.Empty;
            String callerName = String.Empty;
            String vendorMode = String.Empty;
            Boolean scheduledTask = false;
            String archiveType = String.Empty;
            String pkVersionsToKeep = String.Empty;
            AutoloaderUpdaterContext context = AutoloaderUpdaterContext.Manual;
            QuotingApplicationUI appToRun = QuotingApplicationUI.Unspecified;

            // The OR adds TLS 1.2 to the protocols already enabled rather than replacing them, so
            // later server connections in this process can negotiate it.
            System.Net.ServicePointManager.SecurityProtocol |= SecurityProtocolType.Tls12;

            // always try to obtain credentials via named pipe
            string authServerName = GetAuthServer(args);
            // When a credential server is named on the command line, the user name and password
            // come from its named pipe, and the positional user and password arguments are ignored
            // in the switch below.
            UserInfo userInfo;
            if (!string.IsNullOrEmpty(authServerName))
            {
                try
                {
                    userInfo = ObtainCredentials(authServerName);
                    if (userInfo != null)
                    {
                        strWindowsUser = userInfo.UserName;
                        strWindowsPassword = userInfo.Password;
                    }
                }
                catch(Exception err)
                {
                    // A failed pipe read is only logged; because the auth server was named, the
                    // positional credentials are not used either, so the run goes on with empty
                    // credentials.
                    PostMessage(err.Message, err.Source);
                }               
            }

            // Each case takes its own positional argument and then jumps to the next lower case,
            // so N arguments fill the first N values; with 3 arguments, callerName is args[2], the
            // password args[1] and the user args[0], while the silent flag, vendor mode and the
            // rest keep their defaults. More than eight arguments take the default branch, which
            // reads the same eight and ignores the rest except for the keyword scan.
            switch (args.Length)
            {
                case 8:
                default:
                    pkVersionsToKeep = args[7];
                    goto case 7;
                case 7:
                    archiveType = args[6];
                    goto case 6;
                case 6:
                    // A positional flag counts as set only when the argument trims to exactly 1;
                    // any other text, such as true or yes, leaves it false.
                    scheduledTask = !String.IsNullOrEmpty(args[5]) && args[5].Trim() == "1";
                    goto case 5;
                case 5:
                    vendorMode = args[4];
                    goto case 4;
                case 4:
                    bSilentMode = !String.IsNullOrEmpty(args[3]) && args[3].Trim() == "1";
                    goto case 3;
                case 3:
                    callerName = args[2];
                    if (!bSilentMode)
                    {
                        // Caller names none and terminalservicesautoloader force silent mode even
                        // when the silent flag argument was not 1; the comparison ignores case.
                        bSilentMode = callerName.ToLower() == "none" || callerName.ToLower() == "terminalservicesautoloader";
                    }

                    goto case 2;
                case 2:
                    if (string.IsNullOrEmpty(authServerName))
                    {
                        // Positional credentials are used only when no credential server was
                        // given, so a pipe result is never overwritten by arguments.
                        strWindowsPassword = args[1];
                    }
                    goto case 1;
                case 1:
                    if (string.IsNullOrEmpty(authServerName))
                    {
                        strWindowsUser = args[0];
                    }
                    goto case 0;
                case 0:

                    // Keywords are searched from index 2 onward whatever the argument count, so
                    // they may sit anywhere after the user and password, even in the caller-name
                    // slot.
                    Boolean basecampRepair = false;
                    for (int i = 2; i < args.Length; i++)
                    {
                        switch (args[i])
                        {
                            case "basecamprepair":
                                basecampRepair = true;
                                break;

                            case "runcenterpoint":
                                appToRun = QuotingApplicationUI.CenterPoint;
                                break;

                            case "runtouchquote":
                                appToRun = QuotingApplicationUI.TouchQuoteForWindows;
                                break;
                        }
                    }

                    // Context priority: caller bc first, then silent mode or a service caller
                    // name, then no caller at all, which means Web when the repair keyword was
                    // given and Manual otherwise; every other caller name gives ApplicationMode.
                    string callerNameLower = callerName.ToLower();
                    if (callerNameLower == "bc")
                    {
                        context = AutoloaderUpdaterContext.BaseCamp;
                    }
                    else if (bSilentMode || callerNameLower == "none" || callerNameLower == "terminalservicesautoloader" || callerNameLower == "terminalservicesautoloaderservice")
                    {
                        context = AutoloaderUpdaterContext.SilentMode;
                    }
                    else if (string.IsNullOrEmpty(callerNameLower))
                    {
                        context = basecampRepair ? AutoloaderUpdaterContext.Web : AutoloaderUpdaterContext.Manual;
                    }
                    else
                    {
                        context = AutoloaderUpdaterContext.ApplicationMode;
                    }

                    //Make Sure We Are Not Running This From the Server Rather Than On a Client
                    try
                    {
                        // A marker file named check.ontheserver beside the executable means this
                        // copy sits in a server folder, so the run stops before anything is
                        // downloaded or launched.
                        if (new FileInfo(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + "\\check.ontheserver").Exists)
                        {

                            sMessage = "AutoloaderUpdater can only be run from a client directory.";

                            if (!bSilentMode)
                                MessageBox.Show(sMessage, "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Error);

                            return;
                        }

                        //look for needed files (like autoloader.exe) here and right before the autoloader is launched
                        //if it is determined that these files are missing this will not disturb the user at this point
                        //like it would if we waited until we tried to launch the autoloader to find out it was missing

                        int iFileCheckLoopCounter = 0;

                        // Conflicting processes are polled once a second until none remain or
                        // ProcessCleanUpTime is used up; with 10000 that is at most ten sleeps,
                        // about ten seconds, before the final check below.
                        while (IsAutoloaderRunning(ref conflictingProcessName) && iFileCheckLoopCounter < AutoloaderUpdater.ProcessCleanUpTime)
                        {
                            //This code was added for cases where the autoloader is killed but one of these two processes is still alive for a while longer which prevents the autoloader from being updated
                            iFileCheckLoopCounter += 1000;
                            Thread.Sleep(1000);
                        }
                        //now check again
                        if (IsAutoloaderRunning(ref conflictingProcessName))
                        {
                            // If a conflict is still there after waiting, the user is warned
                            // unless silent, the message is logged, and no update is attempted.
                            sMessage = conflictingProcessName + " is currently running. Please wait for it to finish. You can also close it and try again.";

                            if (!bSilentMode)
                                MessageBox.Show(sMessage, "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                            AutoloaderUpdater.PostMessage(sMessage, "AutoloaderUpdater.Main");
                            return;
                        }
                    }
                    catch (System.Exception e)
                    {
                        // Any exception here, including the DiagnosticsError that
                        // IsAutoloaderRunning throws, ends the run without an update.
                        sMessage = ZALDETIA.AutoloaderLib.AutoloaderUpdaterLib.GetExceptionErrorMessage(e);

                        if (!bSilentMode)
                            MessageBox.Show("Unhandled Exception Occurred: " + sMessage, "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Error);

                        AutoloaderUpdater.PostMessage(e.Message, e.Source);
                        return;
                    }

                    // The form is created only after the checks pass; its Context is read later
                    // when performance data is written.
                    AutoloaderUpdater autoloader = new AutoloaderUpdater();
                    autoloader.Context = context;

                    try
                    {
                        //Use this version when running silently (scheduled or under Terminal Services)
                        if (bSilentMode)
                        {
                            // In silent mode the update runs on this thread and the form is never
                            // shown, so the launch branch below is entered whatever the update
                            // outcome.
                            AutoloaderUpdater.StartUpdateGzip(autoloader);
                        }
                        else
                        {
                            // Unless started as a scheduled task, the user must confirm a message
                            // box before the update starts.
                            if (!scheduledTask)
                            {
                                //Use this version when the CenterPoint client is doing the launching (CP checks in the registry to determine if Autoloader is running or not)
                                System.Windows.Forms.MessageBox.Show(Resources.Strings.AutoloaderNeedsToBeUpdatedClickOkToContinue, Resources.Strings.AutoloaderUpdater, MessageBoxButtons.OK, MessageBoxIcon.None);
                            }
                            //Use this version when the user the double clicking on the AutoloaderUpdaster.exe to repair a bad Basecamp install
                            System.Threading.ThreadPool.QueueUserWorkItem(AutoloaderUpdater.StartUpdateGzip, autoloader);
                        }

                        // Only an OK result, or silent mode, leads to a relaunch; the exact caller
                        // name, compared case-sensitively here, then decides what is started.
                        if (bSilentMode || (autoloader.ShowDialog() == System.Windows.Forms.DialogResult.OK))
                        {
                            if (callerName == "TerminalServicesAutoloader")
                            {
                                // Service-style callers restart the Autoloader with a fixed
                                // argument string; empty credentials are passed as a pair of
                                // quotes by MakeArgumentStringValid so the argument positions stay
                                // intact.
                                FENMEROProcess.Launch(new FENMEROLaunchProcessParams() { UserName = MakeArgumentStringValid(strWindowsUser), Password = MakeArgumentStringValid(strWindowsPassword), LocationOfExecutable = autoloader.ApplicationDirectory, TargetApp = FENMEROProcess.Application.Autoloader, AdditionalParamaters = { "None 1 --scheduledtask" } });
                            }
                            else if (callerName == "TerminalServicesAutoloaderService")
                            {
                                FENMEROProcess.Launch(new FENMEROLaunchProcessParams() { UserName = MakeArgumentStringValid(strWindowsUser), Password = MakeArgumentStringValid(strWindowsPassword), LocationOfExecutable = autoloader.ApplicationDirectory, TargetApp = FENMEROProcess.Application.Autoloader, AdditionalParamaters = { "AutoloaderService 1 --scheduledtask" } });
                            }
                            else if (callerName.Equals("Me") || callerName.Equals("BC"))
                            {
                                //BC user do nothing
                            }
                            else if (callerName == "CacheManager")
                            {
                                // For the CacheManager caller the credentials, archive type and
                                // versions-to-keep values are forwarded in quoted named arguments,
                                // together with a switch telling it not to start this updater
                                // again.
                                String cacheManagerPath = autoloader.ApplicationDirectory + "\\CacheManager.exe";
                                if (File.Exists(cacheManagerPath))
                                {
                                    ProcessStartInfo p = new ProcessStartInfo(cacheManagerPath);
                                    p.Arguments = "/UserName:\"" + strWindowsUser + "\" /Password:\"" + strWindowsPassword + "\" /ArchiveType:\"" + archiveType + "\" /PKVersionsToKeep:\"" + pkVersionsToKeep + "\" /SkipAutoloaderUpdater:true";
                                    Process.Start(p);
                                }
                                else
                                {
                                    // A missing CacheManager executable is shown unless silent and
                                    // logged, but it is not treated as an update failure.
                                    sMessage = string.Format(Resources.Strings.IsMissingAndCouldNotBeStarted + System.Environment.NewLine, cacheManagerPath);

                                    if (!bSilentMode)
                                        MessageBox.Show(sMessage, "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                                    AutoloaderUpdater.PostMessage(sMessage, "AutoloaderUpdater.Main");
                                }
                            }
                            else
                            {
                                // Scheduled is 1 when running silently or when the caller was
                                // exactly None; it becomes the second positional argument of the
                                // relaunch.
                                Boolean bScheduled = (bSilentMode || callerName == "None");

                                // Relaunch arguments in order: caller name, scheduled flag, a
                                // fixed 0, vendor mode, scheduled-task flag, a fixed 1 for
                                // progress display, then an optional run keyword copied from the
                                // original command line.
                                FENMEROLaunchProcessParams launchParams = new FENMEROLaunchProcessParams();
                                launchParams.UserName = MakeArgumentStringValid(strWindowsUser);
                                launchParams.Password = MakeArgumentStringValid(strWindowsPassword);
                                launchParams.LocationOfExecutable = autoloader.ApplicationDirectory;
                                launchParams.TargetApp = FENMEROProcess.Application.Autoloader;
                                launchParams.AdditionalParamaters.Add(MakeArgumentStringValid(callerName));
                                launchParams.AdditionalParamaters.Add(Convert.ToInt32(bScheduled).ToString());
                                launchParams.AdditionalParamaters.Add("0");
                                launchParams.AdditionalParamaters.Add(MakeArgumentStringValid(vendorMode));
                                launchParams.AdditionalParamaters.Add(Convert.ToInt32(scheduledTask).ToString());
                                launchParams.AdditionalParamaters.Add("1"); // DisplayProgress
                                if (appToRun == QuotingApplicationUI.CenterPoint)
                                {
                                    launchParams.AdditionalParamaters.Add("runcenterpoint");
                                }
                                else if (appToRun == QuotingApplicationUI.TouchQuoteForWindows)
                                {
                                    launchParams.AdditionalParamaters.Add("runtouchquote");
                                }
                                FENMEROLaunchProcessResult launchProcessResult = FENMEROProcess.Launch(launchParams);
                                // Only a FileNotFound launch result is reported; other results are
                                // not examined here.
                                if (launchProcessResult.Result == FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.FileNotFound)
                                {
                                    sMessage = string.Format(Resources.Strings.IsMissingAndCouldNotBeStarted + System.Environment.NewLine, Path.Combine(autoloader.ApplicationDirectory, FENMEROProcess.GetApplicationExeName(FENMEROProcess.Application.Autoloader)));

                                    if (!bSilentMode)
                                        MessageBox.Show(sMessage, "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                                    AutoloaderUpdater.PostMessage(sMessage, "AutoloaderUpdater.Main");
                                }
                            }
                        }
                        else
                        {
                            // Any result other than OK produces this message followed by the
                            // ErrorMessage gathered during the update.
                            sMessage = Resources.Strings.AutoloaderUpdaterHasFailedPleaseContactCustomerSupport + System.Environment.NewLine;

                            sMessage += autoloader.ErrorMessage;

                            if (!bSilentMode)
                                MessageBox.Show(sMessage, "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Error);

                            AutoloaderUpdater.PostMessage(sMessage, "AutoloaderUpdater.Main");
                        }

                    }
                    catch (System.Exception e)
                    {
                        // Exceptions from the update or the launch are reported with stack traces,
                        // the inner exception's included, and logged under the exception's source.
                        sMessage = e.Message + "\n" + e.StackTrace + "\n\n";

                        if (e.InnerException != null)
                        {
                            sMessage += string.Format(Resources.Strings.InnerException0, (e.InnerException.Message + "\n" + e.InnerException.StackTrace));
                        }

                        if (!bSilentMode)
                            MessageBox.Show(string.Format(Resources.Strings.UnhandledExceptionOccurred0, sMessage), "AutoloaderUpdater", MessageBoxButtons.OK, MessageBoxIcon.Error);

                        AutoloaderUpdater.PostMessage(sMessage, e.Source);
                    }
                    break;
            }
        }

        /// <summary>
        /// Reads the user name and password from the named pipe of the given server, passing
        /// ProcessCleanUpTime as the read limit; the result may be null, which Main checks before
        /// using it.
        /// </summary>
        private static UserInfo ObtainCredentials(string server)
        {
            var client = new NamedPipesCredentialsExchangeClient();

            return client.ReadData(server, ProcessCleanUpTime);
        }

        /// <summary>
        /// Get name of server that provides credentials via named pipe
        /// </summary>
        private static string GetAuthServer(string[] args)
        {
            // The first argument whose trimmed, lowercased text starts with the credential
            // server's command-line prefix wins, and the rest of that argument is returned as the
            // server name. Null is returned when no argument matches, which makes Main fall back
            // to positional credentials.
            foreach (string item in args)
            {
                if (item.Trim().ToLower().StartsWith(NamedPipesCredentialsExchangeServer.CommandLineParamName))
                {
                    return item.Trim().ToLower().Substring(NamedPipesCredentialsExchangeServer.CommandLineParamName.Length);
                }
            }

            return null;
        }

        /// <summary>
        /// Function makes sure the argument is valid before we pass it into the exe.
        /// We want to keep all transparent info in string form if at allpossible, so we do transformations here.
        /// </summary>
        private static String MakeArgumentStringValid(String Argument)
        {
            // Null or empty becomes a literal pair of double quotes so the launched program still
            // sees an argument at that position; any other value passes unchanged.
            if (String.IsNullOrEmpty(Argument))
            {
                return "\"\"";
            }
            else
            {
                return Argument;
            }
        }

        private static Boolean IsAutoloaderRunning(ref String conflictingProcessName)
        {
            // Checks stop at the first hit, and the executable name of that process is stored in
            // conflictingProcessName for the user message.
            Boolean ret = false;

            // find Autoloader in running tasks
            //   autoloader is executing from AutoloaderFiles location
            // find ParadigmPlus in running tasks
            //   pp is executing from Download location
            // find AutoloaderUpdater task
            //   can have 2 while downloader works - one is it self and one is downloader
            //   later call IsAutoloaderRunning when initial is finished to
            //   wait for one to finish


            try
            {
                List<string> paths = new List<string>();

                // The directory list holds only this executable's own folder, so processes with
                // the same names started from elsewhere do not count.
                paths.Add(Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName));

                Process[] proc = System.Diagnostics.Process.GetProcesses();

                if (ret == false)
                {
                    var procs1 = AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("Autoloader", proc, paths);
                    if (procs1.Count > 0)
                    {
                        conflictingProcessName = "Autoloader.exe";
                        ret = true;
                    }
                }

                if (ret == false)
                {
                    var procs2 = AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("ParadigmPlus", proc, paths);
                    if (procs2.Count > 0)
                    {
                        conflictingProcessName = "ParadigmPlus.exe";
                        ret = true;
                    }
                }

                if (ret == false)
                {
                    var procs3 = AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("AutoloaderUpdater", proc, paths);
                    // More than one match is required because this updater process is itself in
                    // the list; a second instance in the same folder is the conflict.
                    if (procs3.Count > 1)
                    {
                        conflictingProcessName = "AutoloaderUpdater.exe";
                        ret = true;
                    }
                }
            }
            catch(Exception ex)
            {
                // Any failure while listing processes is rethrown as DiagnosticsError, which
                // Main's catch turns into an error message and an early exit.
                throw new Exception("DiagnosticsError", ex);
            }
            return ret;
        }

        /// <summary>
        /// static function to process the your autoloader updates, gzip functions are use to speed the transfer of data between the client and the server
        /// </summary>
        /// <param name="sender">autoloaderupdater form object</param>
        public static void StartUpdateGzip(Object sender)
        {
            Boolean copyComplete = false;
            Boolean bUpdateXMLconfigFile = false;
            String strMsg = "";

            // The parameter is object so the method fits a thread-pool callback; it has to be the
            // AutoloaderUpdater form, or the cast throws.
            AutoloaderUpdater autoloader = (AutoloaderUpdater)sender;

            try
            {
                //ApplicationDirectory ends with no "\" and contains no file name
                autoloader.ApplicationDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                // A random name under the system temp folder gives each run its own download area.
                autoloader.TempDirectory = Path.Combine(Path.GetTempPath(), HiddenTemporaryFolderPrefix + Path.GetRandomFileName());
                // strMsg keeps the folder without a trailing backslash because the config file
                // names, which start with one, are appended to it directly; ApplicationDirectory
                // gets its trailing backslash only after this copy.
                strMsg = autoloader.ApplicationDirectory;
                if (!autoloader.ApplicationDirectory.EndsWith("\\"))
                {
                    autoloader.ApplicationDirectory += "\\";
                }

                // Proxy settings are loaded before the config is parsed and before any server call
                // is made.
                autoloader.LoadProxySettings();                
                AutoloaderUpdaterFailureCodes FailureCode = AutoloaderUpdaterFailureCodes.None;

                // ParseConfigFile returns true or throws; a false result would be reported as an
                // invalid configuration.
                if (!autoloader.ParseConfigFile(strMsg, ref bUpdateXMLconfigFile))
                {
                    FailureCode = AutoloaderUpdaterFailureCodes.InvalidConfigurationFile;
                    autoloader.ErrorMessage = Resources.Strings.FailedToLoadConfigurationFileCannotContinue;
                    AutoloaderUpdater.PostMessage(autoloader.ErrorMessage, "AutoloaderUpdater.StartUpdate");
                }
                else
                {
                    List<AutoloaderFile> AutoloaderFiles;
                    string errorMsg;

                    // Downloading starts only with a non-empty file list from the server.
                    if (!autoloader.GetAutoloaderFileList(out AutoloaderFiles, out errorMsg))
                    {
                        FailureCode = AutoloaderUpdaterFailureCodes.ErrorRetrievingAutoloaderFilesList;
                        autoloader.ErrorMessage = errorMsg;
                    }
                    else
                    {
                        //get all autoloader files and version info from server
                        var downloadStatus = autoloader.DownloadFileUpdates(AutoloaderFiles);
                        // Copying runs even when some downloads failed, so files that did arrive
                        // are still installed; when both steps fail, the download failure is the
                        // code recorded.
                        copyComplete = autoloader.CopyFilesToDestination();
                        if (!downloadStatus)
                        {
                            FailureCode = AutoloaderUpdaterFailureCodes.ErrorDownloadingFiles;
                        }
                        else if (!copyComplete)
                        {
                            FailureCode = AutoloaderUpdaterFailureCodes.ErrorCopyingFiles;
                        }
                    }
                }

                //update performance data
                UpdatePerformanceData(autoloader.Context, FailureCode, autoloader.ApplicationDirectory, autoloader.m_iSaveBaseCampFilesForXDays);

                // The dialog result depends on the copy result alone; a download failure is still
                // recorded in the performance data through the failure code.
                if (copyComplete)
                {
                    autoloader.DialogResult = System.Windows.Forms.DialogResult.OK;
                }
                else
                {
                    autoloader.DialogResult = System.Windows.Forms.DialogResult.Abort;
                }
            }
            catch (System.Exception e)
            {
                // An unexpected exception aborts the dialog and stores the message and stack
                // traces in ErrorMessage for Main to show.
                autoloader.DialogResult = System.Windows.Forms.DialogResult.Abort;
                autoloader.ErrorMessage = e.Message + "\n" + e.StackTrace + "\n\n";

                if (e.InnerException != null)
                {
                    autoloader.ErrorMessage += string.Format(Resources.Strings.InnerException0, (e.InnerException.Message + "\n" + e.InnerException.StackTrace));
                }

                AutoloaderUpdater.PostMessage(autoloader.ErrorMessage, "AutoloaderUpdater.StartUpdate");
            }
            finally
            {
                try
                {
                    // The temp folder is removed on every exit path, and failures here are
                    // ignored.
                    autoloader.DeleteTempDirectory();
                }
                catch
                {
                    // delegate is executed at shutdown and also possibly by IRS form at win 8
                    // files could be in use at shutdown
                }

                if (autoloader != null)
                {
                    try
                    {
                        // Closing the form ends ShowDialog in Main; in silent mode the form was
                        // never shown, and exceptions from Close are ignored.
                        autoloader.Close();
                    }
                    catch
                    {
                        // delegate is executed at shutdown and also possibly by IRS form at win 8
                        // form could already be closed
                    }
                }
            }
        }

        //----------------------------------------------------------------------------------------------------------

        private static void UpdatePerformanceData(AutoloaderUpdaterContext Context, AutoloaderUpdaterFailureCodes FailureCode, string ApplicationDirectory, int SaveBaseCampFilesForXDays)
        {
            // Runs for every context except BaseCamp. Each run adds an operation whose subtype is
            // the Run offset plus the context value, and a failed run adds a second one with the
            // Failure offset plus the failure code; the object is then written back with the
            // retention days from the config. Any exception is swallowed, so reporting does not
            // change the update outcome.
            if (Context != AutoloaderUpdaterContext.BaseCamp)
            {
                try
                {
                    string strLegacyEmployeeID;

                    AutoloaderPerformanceData PerformanceData = AutoloaderPerformanceData.GetPerformanceObject(ApplicationDirectory, Guid.Empty, out strLegacyEmployeeID, null);
                    PerformanceData.AddOperation(OperationType.ApplyAutoloaderUpdaterUpdates, Convert.ToInt32(AutoloaderUpdaterOperationSubTypeOffset.Run) + Convert.ToInt32(Context));
                    if (FailureCode != AutoloaderUpdaterFailureCodes.None)
                    {
                        PerformanceData.AddOperation(OperationType.ApplyAutoloaderUpdaterUpdates, Convert.ToInt32(AutoloaderUpdaterOperationSubTypeOffset.Failure) + Convert.ToInt32(FailureCode));
                    }
                    AutoloaderPerformanceData.WritePerformanceObject(ApplicationDirectory, strLegacyEmployeeID, PerformanceData, SaveBaseCampFilesForXDays);
                }
                catch
                {
                }
            }
        }

        private void CreateTempDirectory()
        {
            // Creates TempDirectory when needed; the attribute assignment sets Hidden alone,
            // replacing any other attributes the folder had.
            var tempDir = new DirectoryInfo(TempDirectory);
            if (!tempDir.Exists)
            {
                tempDir.Create();
                tempDir.Refresh();
            }
            tempDir.Attributes = FileAttributes.Hidden;
        }

        private void DeleteTempDirectory()
        {
            // Deletes the temp folder with everything under it; a missing folder does nothing.
            if (Directory.Exists(TempDirectory))
            {
                Directory.Delete(TempDirectory, recursive: true);
            }
        }

        private bool CopyFilesToDestination()
        {
            bool bResult = true;

            try
            {
                // Each entry is a relative path with a leading backslash, so the target is
                // ApplicationDirectory plus the path and the source is TempDirectory plus the same
                // path.
                foreach (var file in m_AutloaderFiles)
                {
                    var fileInfoOld = new System.IO.FileInfo(ApplicationDirectory + file);

                    if (fileInfoOld.Exists)
                    {
                        // An existing target gets Normal attributes first so read-only or hidden
                        // files can be overwritten.
                        fileInfoOld.Attributes = System.IO.FileAttributes.Normal;
                    }
                    else
                    {
                        // For a new file the target folder is created, which does nothing if it
                        // already exists, and is given Normal attributes.
                        var folder = new DirectoryInfo(fileInfoOld.DirectoryName);
                        folder.Create();
                        folder.Attributes = System.IO.FileAttributes.Normal;
                    }

                    var fileInfoTemp = new System.IO.FileInfo(TempDirectory + file);
                    fileInfoTemp.CopyTo(fileInfoOld.FullName, overwrite: true);
                }
            }
            catch (System.Exception e)
            {
                // The first exception ends the loop, so files later in the list are not copied; it
                // is logged and the method returns false.
                bResult = false;
                PostMessage(e.Message, "AutoloaderUpdater.CopyFilesToDestination");
            }

            return bResult;
        }

        public static void PostMessage(String errorDescription, String errorSource)
        {
            // Each entry is one line: the local time in brackets, the description, then the source
            // in parentheses, written to the log beside the executing assembly; the file is
            // created on first use and appended to afterwards.
            String filename = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) + LogFile;

            StringBuilder ss = new StringBuilder();
            String datetime = "[" + DateTime.Now.ToString() + "] ";
            ss.Append(datetime);
            ss.Append(errorDescription);
            ss.Append(" (");
            ss.Append(errorSource);
            ss.Append(")");

            if (File.Exists(filename) == false)
            {
                StreamWriter writer = new StreamWriter(filename, false);

                writer.WriteLine(ss.ToString());
                writer.Flush();
                writer.Close();
            }
            else
            {
                StreamWriter writer = new StreamWriter(filename, true);

                writer.WriteLine(ss.ToString());
                writer.Flush();
                writer.Close();
            }
        }

        /// <summary>
        /// This function check if the locally stored Hash values are the same as the servers hash values
        /// files dont match the function update the files
        /// </summary>
        /// <returns></returns>
        private bool DownloadFileUpdates(List<AutoloaderFile> AutoloaderFiles)
        {
            // The result is the AND of every per-file outcome, so one bad path or failed download
            // makes it false while the remaining files are still processed.
            bool bIntegrityResult = true;

            //selectively grab according to hash value
            DeleteTempDirectory();
            // The temp folder is deleted and recreated first, so leftovers from an earlier call
            // are not picked up.
            CreateTempDirectory();

            for (int i = 0; i < AutoloaderFiles.Count; i++)
            {
                MemoryStream fi = null;

                var autoloader = AutoloaderFiles[i];
                string fileName = autoloader.FileRelativePath;
                string hashValue = autoloader.HashValue;

                // Entries with a null or empty relative path are skipped and do not affect the
                // result.
                if ((fileName != null) && (fileName.Length > 0))
                {
                    if (!fileName.StartsWith("\\"))
                    {
                        // Paths are normalized to start with a backslash, the form
                        // m_AutloaderFiles and the copy step rely on.
                        fileName = "\\" + fileName;
                    }

                    // A path that resolves outside either the installation folder or the temp
                    // folder, for example one climbing up with ..\.., is logged, skipped and marks
                    // the overall result false.
                    if (!IsPathInsideFolder(ApplicationDirectory, fileName) || !IsPathInsideFolder(TempDirectory, fileName))
                    {
                        bIntegrityResult = false;
                        AutoloaderUpdater.PostMessage("Invalid file path: " + fileName, "AutoloaderUpdater.StartUpdateGzip");
                        continue;
                    }

                    // ApplicationDirectory ends with a backslash, so this strips and restores it
                    // and then appends the path without its leading backslash; for C:\App\ and
                    // \bin\a.dll the local file is C:\App\bin\a.dll.
                    string foo = ApplicationDirectory.Substring(0, ApplicationDirectory.LastIndexOf("\\")) + "\\";
                    foo += fileName.Substring(1, (fileName.Length - 1));
                    // A missing local file hashes to an empty string, so it differs from any
                    // non-empty server hash and gets downloaded.
                    string currentHashValue = this.GenerateHashValue(foo);

                    //determine if the files match, if files do not match this is an indication that the files need to the updated
                    if (hashValue != currentHashValue)
                    {
                        // counter is 1-based and also names the chunk in the failure message.
                        int totalChunk = 0;
                        int counter = 1;
                        bool bSuccess = false;
                        bool bWriteLockObtained = false;
                        bool bUseDataCacheForReadOnly = false;
                        string sReadLockName = string.Empty;
                        string sWriteLockName = string.Empty;
                        string sGzipFormat = ".gz.";

                        try
                        {
                            string sTempDownloadPath = TempDirectory + "\\";
                            // Each file gets its own cache folder named after its relative path
                            // under the cache root's fixed subfolders; \bin\a.dll, for example,
                            // gives a folder ending in \bin\a.dll that holds only that file's
                            // chunks.
                            string sFileCachePath = this.m_sCachePath + AUTOLOADER_CACHE_FOLDER + "\\Centerpoint\\";
                            sTempDownloadPath += fileName.Substring(1, (fileName.Length - 1));
                            sFileCachePath += fileName.Substring(1, (fileName.Length - 1));

                            // The chunk count comes from the server; if that call fails nothing is
                            // downloaded and bSuccess stays false for this file.
                            if (this.GetTotalFileChunk(ref totalChunk, fileName))
                            {
                                // GetCacheLock yields either a write lock, meaning this run fills
                                // the cache, or a read lock, meaning chunks are read from it; when
                                // it fails or caching is off, chunks come straight from the
                                // server. The lock path is kept in m_sCacheLock so the finally
                                // block can remove it.
                                if (this.AllowDataCaching &&
                                    this.GetCacheLock(ref sReadLockName, ref sWriteLockName, sFileCachePath, sGzipFormat, totalChunk, hashValue))
                                {
                                    if (sWriteLockName != null && sWriteLockName.Length > 0)
                                    {
                                        bWriteLockObtained = true;
                                        this.m_sCacheLock = sWriteLockName;
                                    }
                                    else if (sReadLockName != null && sReadLockName.Length > 0)
                                    {
                                        bUseDataCacheForReadOnly = true;
                                        this.m_sCacheLock = sReadLockName;
                                    }
                                }

                                bSuccess = true;
                                byte[] bzipChunk = null;
                                fi = new MemoryStream();

                                while (bSuccess && (counter <= totalChunk))
                                {
                                    bool bDataFromLocalCache = false;
                                    // Chunks are fetched in order from 1 to totalChunk; once
                                    // bSuccess turns false the loop ends.
                                    bSuccess &= this.GetChunkedNCompressed(ref bzipChunk, fileName, counter, sGzipFormat, 
                                        bUseDataCacheForReadOnly, ref bDataFromLocalCache, sFileCachePath);

                                    // With a write lock each chunk is also saved into the cache as
                                    // the file name plus .gz. plus the chunk number, e.g.
                                    // a.dll.gz.3, the names GetCachedFileChunkNCompress reads
                                    // later.
                                    if (bWriteLockObtained)
                                    {
                                        string sTemp = fileName.Substring(fileName.LastIndexOf('\\'));
                                        FileInfo fi1 = new FileInfo(sFileCachePath + sTemp + sGzipFormat + counter);
                                        if (!fi1.Directory.Exists)
                                        {
                                            fi1.Directory.Create();
                                        }
                                        this.CreateFile(fi1.FullName, null, bzipChunk);
                                    }

                                    // Chunks are appended in order; the joined bytes are inflated
                                    // below as a single gzip stream.
                                    fi.Write(bzipChunk, 0, bzipChunk.Length);
                                    counter++;
                                }

                                // A file with zero chunks leaves the stream empty and is not
                                // recorded for copying.
                                if (bSuccess && (fi.Length > 0))
                                {
                                    var folders = new List<string>();
                                    // Recording the path here is what makes CopyFilesToDestination
                                    // install this file.
                                    this.m_AutloaderFiles.Add(fileName);
                                    // The folder part keeps both backslashes, e.g. \bin\ for
                                    // \bin\a.dll, and is created hidden inside the temp folder.
                                    string path = fileName.Substring(0, fileName.LastIndexOf("\\") + 1);

                                    if (!folders.Contains(path))
                                    {
                                        var FolderTemp = new DirectoryInfo(this.TempDirectory + path);
                                        if (!FolderTemp.Exists)
                                        {
                                            FolderTemp.Create();
                                            FolderTemp.Refresh();
                                            FolderTemp.Attributes = FileAttributes.Hidden;
                                            folders.Add(path);
                                        }
                                    }

                                    // The joined chunks are written to the download path plus .gz
                                    // and then inflated to the download path itself; only the
                                    // inflated file is copied later.
                                    FileInfo fiZip = new FileInfo(sTempDownloadPath + ".gz");
                                    using (FileStream fo = fiZip.Create())
                                    {
                                        byte[] buf = fi.ToArray();
                                        fo.Write(buf, 0, buf.Length);
                                    }

                                    {
                                        // Unzip
                                        FileInfo fiOut = new FileInfo(sTempDownloadPath);
                                        using (FileStream instream = fiZip.OpenRead())
                                        {
                                            using (FileStream outstream = File.Create(fiOut.FullName))
                                            {
                                                using (Compression.GZipStream decompressStream = new Compression.GZipStream(instream, Compression.CompressionMode.Decompress))
                                                {
                                                    // Inflation copies 4096-byte blocks until Read
                                                    // returns 0 at the end of the gzip data.
                                                    byte[] buf = new byte[4096];
                                                    int nRead;
                                                    while ((nRead = decompressStream.Read(buf, 0, buf.Length)) != 0)
                                                    {
                                                        outstream.Write(buf, 0, nRead);
                                                    }
                                                }
                                            }
                                        }

                                        if (autoloader.TimeStamp != null)
                                        {
                                            // attempt to set modified date for timestamp; time stamp could be invalid date time min value causing conversion to fail
                                            // attempt to set if date stamp is valid
                                            try
                                            {
                                                fiOut.Refresh();
                                                fiOut.LastWriteTimeUtc = (DateTime)autoloader.TimeStamp;
                                            }
                                            catch { }

                                        }
                                    }
                                }

                                // The version file is written last, after every chunk is cached,
                                // as v2: plus the server hash; with no hash or -1 it is not
                                // written, and ValidateVersionFile then treats the entry as having
                                // no version to check.
                                if (bSuccess && bWriteLockObtained)
                                {
                                    if (hashValue != null && hashValue.Length > 0 &&
                                        hashValue != "-1")
                                    {
                                        bSuccess = this.CreateFile(sFileCachePath + @"\" + VERSION_FILE, VERSION_FILE_VERSION + hashValue);
                                    }
                                }
                            }
                        }
                        catch (System.Exception e)
                        {
                            // Any exception marks this file failed and is logged with the chunk
                            // number; the loop then moves on to the next file.
                            bSuccess = false;
                            AutoloaderUpdater.PostMessage(string.Format(Resources.Strings.FailedGettingChunkForFile, counter, fileName, e.Message), "AutoloaderUpdater.StartUpdateGzip");
                        }
                        finally
                        {
                            // Whichever lock this file used is released by deleting its lock file,
                            // also after an exception, so other instances are not left waiting for
                            // it.
                            if (this.m_sCacheLock != null &&
                                this.m_sCacheLock.Length > 0)
                            {
                                if (this.m_sCacheLock.EndsWith(WRITE_LOCK_EXT) ||
                                    this.m_sCacheLock.EndsWith(READ_LOCK_EXT))
                                {
                                    FileInfo fi2 = new FileInfo(this.m_sCacheLock);
                                    this.DeleteFile(fi2);
                                }

                                this.m_sCacheLock = string.Empty;
                            }

                            if (fi != null)
                            {
                                // The memory stream is released for each file, whether or not its
                                // download succeeded.
                                fi.Close();
                                fi.Dispose();
                            }
                        }

                        bIntegrityResult &= bSuccess;
                    }
                    else if (autoloader.TimeStamp != null)
                    {
                        // attempt to set modified date for timestamp; time stamp could be invalid date time min value causing conversion to fail
                        try
                        {
                            // An unchanged file still gets the server timestamp as its last write
                            // time.
                            FileInfo fo = new FileInfo(foo);
                            fo.LastWriteTimeUtc = (DateTime)autoloader.TimeStamp;
                        }
                        catch { }
                    }
                }
            }

            return (bIntegrityResult);
        }

        private static bool IsPathInsideFolder(string baseFolder, string relativePath)
        {
            try
            {
                // The folder is normalized to end with exactly one separator, and the relative
                // path is resolved against it with leading slashes removed; the full result must
                // start with that folder, ignoring case. The added separator keeps C:\App2\x from
                // matching C:\App, and a path that GetFullPath rejects counts as outside.
                string basePath = Path.GetFullPath(baseFolder).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
                string fullPath = Path.GetFullPath(basePath + relativePath.TrimStart('\\', '/'));
                return fullPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase);
            }
            catch (Exception)
            {
                return false;
            }
        }

        private bool GetAutoloaderFileList(out List<AutoloaderFile> AutoloaderFiles, out string ErrorMessage)
        {
            // Returns false with a localized, logged message when the server call fails or yields
            // no files; on success ErrorMessage is empty.
            if (!this.GetListOfAutoloaderFilesWithVersions(out AutoloaderFiles))
            {
                ErrorMessage = Resources.Strings.FailedToGetTheListOfAutoloaderFilesCannotContinue;
                AutoloaderUpdater.PostMessage(ErrorMessage, "AutoloaderUpdater.StartUpdate");
                return false;
            }
            else if (AutoloaderFiles == null || AutoloaderFiles.Count == 0)  //list of the autoloader file cannot be null or empty
            {
                ErrorMessage = Resources.Strings.TheListOfAutoloaderFilesIsNULLorEMPTY;
                AutoloaderUpdater.PostMessage(ErrorMessage, "AutoloaderUpdater.StartUpdate");
                return false;
            }
            ErrorMessage = string.Empty;
            return true;
        }

        /// <summary>
        /// Get list of autoloader files
        /// </summary>
        /// <param name="AutoloaderFiles">List of autoloader files</param>
        /// <returns>Return true if the operation retrieves files correctly, otherwise it will return false</returns>
        private bool GetListOfAutoloaderFilesWithVersions(out List<AutoloaderFile> AutoloaderFiles)
        {
            AutoloaderReturnCode nErrorCode;
            AutoloaderFiles = null;

            // With WCF, the serialized file-info call is tried first; if it throws or returns
            // anything but Success, the older call returning name and version arrays is used
            // instead.
            if (this.UseWCF)
            {
                ZALDETIA.WCF.IAutoloaderServicesWCF foo = GetIAutoloaderServicesWCF(false);

                try
                {
                    String sAutoloaderFiles;
                    nErrorCode = foo.GetAutoloaderFilesInfo(string.Empty, out sAutoloaderFiles);

                    if (nErrorCode == AutoloaderReturnCode.Success)
                    {
                        AutoloaderFiles = AutoloaderFile.LoadListSerialization(sAutoloaderFiles);
                    }
                }
                catch
                {
                    nErrorCode = AutoloaderReturnCode.SystemError;
                }

                if (nErrorCode != AutoloaderReturnCode.Success)
                {
                    String[] AutoloaderFileNames = null;
                    String[] AutoloaderFileVersions = null;
                    // This fallback call is outside the try, so its exceptions reach
                    // StartUpdateGzip's handler.
                    nErrorCode = foo.GetListOfAutoloaderFilesWithVersions(ref AutoloaderFileNames, ref AutoloaderFileVersions);
                    if (nErrorCode == AutoloaderReturnCode.Success)
                    {
                        AutoloaderFiles = new List<AutoloaderFile>();
                        // Names and versions are paired by index, the name array's length drives
                        // the loop, and each entry gets DateTime.MinValue as its timestamp.
                        for (int i = 0; i < AutoloaderFileNames.Length; i++)
                        {
                            AutoloaderFiles.Add(new AutoloaderFile(AutoloaderFileNames[i], AutoloaderFileVersions[i], DateTime.MinValue));
                        }
                    }
                }
            }
            else
            {
                // Without WCF, one web call fills the list with the update server address.
                nErrorCode = AutoloaderWebDataAccess.AutoloaderUpdaterGetAutoloaderFilesInfo(out AutoloaderFiles, this.UpdateServer);
            }
            return nErrorCode == AutoloaderReturnCode.Success;
        }

        /// <summary>
        /// Function obtains the file chunk for the file and stores file inside of the chunkedNCompress byte
        /// </summary>
        /// <param name="FileChunkNCompress">An array of bytes that will store the file that was downloaded from the webservice</param>
        /// <param name="Filename">The name of the file that chunk will be obtained for</param>
        /// <param name="Index">The index of the chunk for the file that will be downloaded</param>
        /// <returns>Returns true if the chunk was obtained successfully, otherwise it will return false</returns>
        private bool GetChunkedNCompressed(ref byte[] FileChunkNCompress, string Filename, int Index, string FileZipType, bool UseDataCache,
            ref bool FileInCache, string CachePath)
        {
            // The result is true exactly when a chunk buffer was obtained, from the cache when
            // UseDataCache is set and the chunk file exists, otherwise from the server; exceptions
            // are logged and give false.
            FileChunkNCompress = null;
            try
            {
                if (UseDataCache)
                {
                    // Cache chunk names use only the last path segment with its backslash, e.g.
                    // \a.dll, joined to the file's cache folder.
                    string sTemp = Filename.Substring(Filename.LastIndexOf('\\'));
                    byte[] buffer = null;
                    if (this.GetCachedFileChunkNCompress(ref buffer, sTemp, Index, FileZipType, CachePath))
                    {
                        FileInCache = true;
                        FileChunkNCompress = buffer;
                    }
                }

                // FileInCache is set only by a cache hit, so a missing cached chunk falls back to
                // the server.
                if (!FileInCache)
                {
                    byte[] buffer1 = null;
                    // Server requests put a fixed folder prefix in front of the relative path.
                    if (this.GetFileChunkNCompress(ref buffer1, @"\Centerpoint\" + Filename, Index))
                    {
                        FileChunkNCompress = buffer1;
                    }
                }
            }
            catch (System.Exception e)
            {
                PostMessage(e.Message, e.Source);
            }

            if (FileChunkNCompress != null)
            {
                return true;
            }

            return false;
        }

        public bool GetCachedFileChunkNCompress(ref byte[] FileChunk, string FileName, int index, string FileZipType, string CachePath)
        {
            bool bRet = false;
            if (Directory.Exists(CachePath))
            {
                // The chunk path is the cache folder, the file name segment, the format and the
                // index, e.g. the folder plus \a.dll.gz.2; a missing folder or file is logged and
                // returns false with FileChunk unchanged.
                string sFileName = FileName + FileZipType + index.ToString();
                string sFilePath = CachePath + sFileName;
                if (File.Exists(sFilePath))
                {
                    FileChunk = File.ReadAllBytes(sFilePath);
                    bRet = true;
                }
                else
                {
                    PostMessage(string.Format(Resources.Strings.ErrorFile0DoesNotExistInTheCache, sFileName), "GetFileChunkNCompress");
                }
            }
            else
            {
                PostMessage(string.Format(Resources.Strings.ErrorDirectory0DoesNotExistInTheCache, CachePath), "GetFileChunkNCompress");
            }
            return bRet;
        }

        /// <summary>
        /// Function will attempt to get the file chunk from the update server
        /// </summary>
        /// <param name="FileChunk">An array of bytes that will store the file that was downloaded from the webservice</param>
        /// <param name="Filename">The name of the file that chunk will be obtained for</param>
        /// <param name="Index">The index of the chunk for the file that will be downloaded</param>
        /// <returns>Returns true if the chunk was obtained successfully, otherwise it will return false</returns>
        public Boolean GetFileChunkNCompress(ref byte[] FileChunk, String Filename, int Index)
        {
            // The code starts as SystemClosed, so a web call that returns null counts as a
            // failure.
            AutoloaderReturnCode nErrorCode = AutoloaderReturnCode.SystemClosed;

            // The compression type goes by reference; the value that comes back is not read here.
            int CompressionType = 2; // gzip

            if (this.UseWCF)
            {
                nErrorCode = GetIAutoloaderServicesWCF(false).AutoloaderUpdaterGetFileChunkNCompress3(Filename, Index, ref CompressionType, out FileChunk);
            }
            else
            {
                FileChunk = AutoloaderWebDataAccess.AutoloaderUpdaterGetFileChunkNCompress(Filename, Index, ref CompressionType, this.UpdateServer);
                if (FileChunk != null)
                {
                    nErrorCode = AutoloaderReturnCode.Success;
                }
            }

            if (nErrorCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>Function returns the number of chunks that are required to download the file</summary>
        /// <param name="totalChunk">A reference variable that will recieve the number of chunks that are required to download the file</param>
        /// <param name="filename">The name of the filename that will be downloaded</param>
        /// <returns>Returns true if the number of chunks was obtained successfully, otherwise it will return false</returns>
        private Boolean GetTotalFileChunk(ref int totalChunk, String filename)
        {
            AutoloaderReturnCode nErrorCode = AutoloaderReturnCode.SystemClosed;

            if (this.UseWCF)
            {
                // The chunk count request sends the relative path without the folder prefix used
                // for chunk requests.
                nErrorCode = GetIAutoloaderServicesWCF(false).AutoloaderUpdaterGetTotalFileChunk(ref totalChunk, filename);
            }
            else
            {
                nErrorCode = AutoloaderWebDataAccess.AutoloaderUpdaterGetTotalFileChunk(ref totalChunk, filename, this.UpdateServer);
            }

            if (nErrorCode != AutoloaderReturnCode.Success)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Function determins if the autoloader file is cached
        /// if cached is is verified as valid data
        /// then function indicates which file or which file segment is cached
        /// </summary>
        private bool GetCacheLock(ref string ReadLock, ref string WriteLock, string FilePath, string FileFormat, int FileCount, string FileVersion)
        {
            bool bResult = false;
            try
            {
                // A cache that is missing, has the wrong version or an incomplete chunk set asks
                // for a write lock; a complete cache or an active writer leads to read-lock
                // attempts.
                var nCacheCode = this.IsCacheDataValid(FilePath, FileFormat, FileCount, FileVersion);

                //if the file is not cached try to create a write lock
                if (nCacheCode == AutoloaderCacheCode.NeedWriteLock)
                {
                    // GetWriteLock can itself answer NeedReadLock when another instance already
                    // holds or just took a write lock.
                    nCacheCode = this.GetWriteLock(ref WriteLock, FilePath, true, FileFormat);
                }

                if (nCacheCode != AutoloaderCacheCode.Success)
                {
                    //if a write lock exists for the cache, try to get a read lock
                    if (nCacheCode == AutoloaderCacheCode.NeedReadLock)
                    {
                        int lastCount = 0;
                        int currCount = 0;
                        DateTime stuckCounterWatch = DateTime.Now;

                        while (nCacheCode == AutoloaderCacheCode.NeedReadLock)
                        {
                            //try to set a read lock, this will be done until either the read lock is be set or a write lock is set instead.
                            nCacheCode = this.GetReadLock(ref ReadLock, FilePath, FileFormat, FileCount, FileVersion);

                            //if another read lock is used to replaced the write lock then wait one second before trying again
                            if (nCacheCode == AutoloaderCacheCode.NeedReadLock)
                            {
                                // While waiting for a read lock, a growing chunk count in the
                                // folder shows a writer is still working and resets the watch; 120
                                // seconds without growth end the wait with Error, otherwise it
                                // sleeps one second and tries again.
                                if (this.GetFileCount(ref currCount, FilePath, FileFormat) == AutoloaderCacheCode.Success &&
                                    currCount > lastCount)
                                {
                                    lastCount = currCount;
                                    
                                    // update the watch!
                                    stuckCounterWatch = DateTime.Now;
                                }

                                if (DateTime.Now.Subtract(stuckCounterWatch).TotalSeconds > 120)
                                {
                                    nCacheCode = AutoloaderCacheCode.Error;
                                }
                                else
                                {
                                    System.Threading.Thread.Sleep(1000);
                                }
                            }
                        }
                    }
                }

                // Only Success counts; the caller then checks which of ReadLock or WriteLock was
                // filled.
                bResult = nCacheCode == AutoloaderCacheCode.Success;
            }
            catch (System.Exception ex)
            {
                PostMessage(ex.Message, ex.Source);
                bResult = false;
            }
            return bResult;
        }

        public AutoloaderCacheCode IsCacheDataValid(string CachePath, string FileFormat, int FileCount, string FileVersion)
        {
            AutoloaderCacheCode nCacheCode = AutoloaderCacheCode.Error;

            string sPath = CachePath;

            // A folder that had to be created cannot hold chunks, so NeedWriteLock is returned at
            // once; Error is returned when the folder could not be checked.
            nCacheCode = this.CacheDirectoryExists(sPath, true);
            if (nCacheCode == AutoloaderCacheCode.NeedWriteLock)
            {
                return nCacheCode;
            }
            else if (nCacheCode == AutoloaderCacheCode.Error)
            {
                return nCacheCode;
            }

            DirectoryInfo diPath = new DirectoryInfo(sPath);

            // A wrong or missing version file needs a rewrite, unless a live writer is already
            // rewriting it, in which case the caller waits through read-lock attempts.
            nCacheCode = this.ValidateVersionFile(diPath, FileVersion);
            if (nCacheCode == AutoloaderCacheCode.Error)
            {
                return nCacheCode;
            }
            else if (nCacheCode == AutoloaderCacheCode.NeedWriteLock)
            {
                // if version file is not right but the folder commpressed files
                // and the version file are being created at that microsecond then use the new files
                if (this.WriteLockExists(sPath))
                {
                    return AutoloaderCacheCode.NeedReadLock;
                }
                else
                {
                    return nCacheCode;
                }
            }

            // A matching version with the right chunk count means the cache is usable for reading;
            // a wrong count needs a writer, unless a live one already exists.
            if (this.ValidateCacheFileCount(diPath, FileFormat, FileCount))
            {
                nCacheCode = AutoloaderCacheCode.NeedReadLock;
            }
            else
            {
                nCacheCode = AutoloaderCacheCode.NeedWriteLock;
            }

            // if files are not right but the folder commpressed files
            // and the version file are being created at that microsecond then use the new files
            if (nCacheCode == AutoloaderCacheCode.NeedWriteLock &&
                this.WriteLockExists(sPath))
            {
                nCacheCode = AutoloaderCacheCode.NeedReadLock;
            }

            return nCacheCode;
        }

        private AutoloaderCacheCode CacheDirectoryExists(string sCachePath, bool createFolderIfDoesNotExist)
        {
            int retryCounter = LOOP_COUNTER;
            AutoloaderCacheCode nCacheCode = AutoloaderCacheCode.None;

            // Success if the folder exists, NeedWriteLock if it was missing and created when
            // asked, Error after five failed attempts with 500 ms pauses between them.
            while (nCacheCode == AutoloaderCacheCode.None)
            {
                try
                {
                    DirectoryInfo di = new DirectoryInfo(sCachePath);
                    if (!di.Exists)
                    {
                        if (createFolderIfDoesNotExist)
                        {
                            di.Create();
                        }

                        nCacheCode = AutoloaderCacheCode.NeedWriteLock;
                    }
                    else
                    {
                        nCacheCode = AutoloaderCacheCode.Success;
                    }
                }
                catch
                {
                    retryCounter--;
                    if (retryCounter == 0)
                    {
                        nCacheCode = AutoloaderCacheCode.Error;
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                    }
                }
            }

            return nCacheCode;
        }

        private AutoloaderCacheCode ValidateVersionFile(DirectoryInfo diPath, string FileVersion)
        {
            AutoloaderCacheCode nCacheCode = AutoloaderCacheCode.Error;

            // No server version, null, empty or -1, means nothing to compare, so any cache
            // contents pass this check.
            if (FileVersion == null || FileVersion.Length == 0 ||
                FileVersion == "-1")
            {
                return AutoloaderCacheCode.Success;
            }

            int retryCounter = LOOP_COUNTER;
            nCacheCode = AutoloaderCacheCode.None;

            while (nCacheCode == AutoloaderCacheCode.None)
            {
                try
                {
                    // The version file in the cache folder matches when it starts with v2: and
                    // ends with the expected hash; for hash abc the content v2:abc matches.
                    FileInfo fi = new FileInfo(diPath.FullName + @"//File.ver");

                    if (fi.Exists)
                    {
                        String strVersion = this.ReadTextFile(fi);

                        if (!string.IsNullOrEmpty(strVersion) &&
                            strVersion.StartsWith(VERSION_FILE_VERSION) &&
                            strVersion.EndsWith(FileVersion))
                        {
                            nCacheCode = AutoloaderCacheCode.Success;
                        }
                        else
                        {
                            nCacheCode = AutoloaderCacheCode.NeedWriteLock;
                        }
                    }
                    else
                    {
                        nCacheCode = AutoloaderCacheCode.NeedWriteLock;
                    }
                }
                catch (Exception ex)
                {
                    // Read errors are retried up to five times with 500 ms pauses and logged each
                    // time; the fifth failure returns Error.
                    retryCounter--;
                    if (retryCounter == 0)
                    {
                        nCacheCode = AutoloaderCacheCode.Error;
                        PostMessage(string.Format(Resources.Strings.ErrorReadingFileVersion0, Resources.Strings.Exiting), "CheckVersionFile");
                        PostMessage(ex.Message, ex.Source);
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage(string.Format(Resources.Strings.ErrorReadingFileVersion0, Resources.Strings.TryingAgain), "CheckVersionFile");
                        PostMessage(ex.Message, ex.Source);
                    }
                }
            }
            return nCacheCode;
        }

        private string ReadTextFile(FileInfo TextFile)
        {
            string bResult = string.Empty;

            using (StreamReader sr = TextFile.OpenText())
            {
                bResult = sr.ReadToEnd();
            }

            return bResult;
        }

        //will return true if a write lock exists and has been young enough to be considered valid
        private bool WriteLockExists(string CachePath)
        {
            // Convenience overload for callers that need only the yes or no answer, not the lock
            // count.
            int nNumberOfLocks = 0;
            return this.WriteLockExists(CachePath, ref nNumberOfLocks);
        }

        private bool WriteLockExists(string CachePath, ref int NumberOfLocks)
        {
            bool bResult = false;

            DirectoryInfo di = new DirectoryInfo(CachePath);
            // Counts .wlk files in the folder, deletes those created a day or more in the past,
            // and counts again; only locks newer than a day make the method return true.
            // NumberOfLocks holds the count after cleanup, or 0 when there were none.
            FileInfo[] fis = di.GetFiles("*" + WRITE_LOCK_EXT);

            NumberOfLocks = fis.Length;

            if (NumberOfLocks > 0)
            {
                // FileInfo.CreationTime does not appear to be the same as Windows 'Date Created' attribute. This leads to cases of files apparently having dates in the future.
                DateTime dtNow = DateTime.Now;
                DateTime dtOldLimit = dtNow.AddDays(-1);

                foreach (FileInfo fi in fis)
                {
                    if (fi.CreationTime <= dtOldLimit)
                    {
                        DeleteFile(fi);
                    }
                }

                NumberOfLocks = di.GetFiles("*" + WRITE_LOCK_EXT).Length;
                if (NumberOfLocks > 0)
                {
                    bResult = true;
                }
            }
            return bResult;
        }

        private bool DeleteFile(FileInfo fiFileToDelete)
        {
            bool bResult = false;
            int retryCounter = LOOP_COUNTER;

            // Returns false for null; a file that does not exist counts as deleted. Failures are
            // retried five times with 500 ms pauses and logged, then false is returned.
            if (fiFileToDelete == null)
            {
                return false;
            }

            bool loop = true;
            while (loop)
            {
                try
                {
                    if (fiFileToDelete.Exists)
                    {
                        fiFileToDelete.Delete();
                    }
                    loop = false;
                    bResult = true;
                }
                catch (System.Exception ex)
                {
                    retryCounter--;
                    if (retryCounter == 0)
                    {
                        loop = false;
                        PostMessage(string.Format(Resources.Strings.CouldNotDeleteFile01, fiFileToDelete.Name, Resources.Strings.Exiting), "DeleteFile");
                        PostMessage(ex.Message, ex.Source);
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage(string.Format(Resources.Strings.CouldNotDeleteFile01, fiFileToDelete.Name, Resources.Strings.TryingAgain), "DeleteFile");
                        PostMessage(ex.Message, ex.Source);
                    }
                }
            }

            return bResult;
        }

        private bool ValidateCacheFileCount(DirectoryInfo diCachePath, string FileFormat, int FileCount)
        {
            bool bResult = false;
            // With a known chunk count the cache must hold exactly that many chunk files; with
            // zero or less any chunk file is enough. With 4 expected and 3 present, the check
            // fails.
            int nCurrentFileCount = this.GetFileCount(diCachePath, FileFormat);

            if (FileCount > 0)
            {
                if (FileCount == nCurrentFileCount) { bResult = true; }
            }
            else if (nCurrentFileCount > 0)
            {
                bResult = true;
            }

            return bResult;
        }

        private int GetFileCount(DirectoryInfo diCache, string FileFormat)
        {
            string sSearchCriteria = this.UpdateFileFormatForSearch(FileFormat);
            return diCache.GetFiles(sSearchCriteria).Length;
        }

        private string UpdateFileFormatForSearch(string FileFormat)
        {
            string sFormat = "*";

            if (FileFormat != null && FileFormat.Length > 0)
            {
                // Turns the chunk suffix into a search pattern: .gz. becomes *.gz.*, which matches
                // chunk files but not lock files or File.ver; a null or empty format matches every
                // file.
                sFormat += FileFormat.TrimStart('\\', '*').TrimEnd('\\', '*') + "*";
            }

            return sFormat;
        }

        public AutoloaderCacheCode GetWriteLock(ref string WriteLock, string sCachePath, bool DeleteOldFiles, string OldFilesFormat)
        {
            AutoloaderCacheCode nCacheCode = AutoloaderCacheCode.Error;
            // The GUID makes this instance's lock name unique, so it can tell its own lock from
            // others when counting.
            Guid myGuid = Guid.NewGuid();

            FileInfo fi;

            int retryCounter = LOOP_COUNTER;
            nCacheCode = AutoloaderCacheCode.None;

            while (nCacheCode == AutoloaderCacheCode.None)
            {
                try
                {
                    // Any live write lock already present means another instance is filling the
                    // cache, so this one should wait for a read lock.
                    if (this.WriteLockExists(sCachePath))
                    {
                        nCacheCode = AutoloaderCacheCode.NeedReadLock;
                    }
                    else
                    {
                        string sWriteFileName = myGuid.ToString() + WRITE_LOCK_EXT;
                        string sWriteFileWithFullPath = sCachePath + "\\" + sWriteFileName;

                        // The lock file holds the machine name; the count below catches another
                        // instance that created its lock at the same moment.
                        if (this.CreateFile(sWriteFileWithFullPath, System.Environment.MachineName))
                        {
                            fi = new FileInfo(sWriteFileWithFullPath);
                            if (fi.Exists)
                            {
                                int NumberOfWriteLocks = 0;
                                if (this.WriteLockExists(fi.DirectoryName, ref NumberOfWriteLocks))
                                {
                                    if (NumberOfWriteLocks > 1)
                                    {
                                        // With more than one lock this instance removes its own
                                        // and backs off to reading; if it cannot delete its own,
                                        // Error is returned.
                                        if (this.DeleteFile(fi))
                                        {
                                            //someone else created teh write lock
                                            //trying again will give us a read lock
                                            nCacheCode = AutoloaderCacheCode.NeedReadLock;
                                        }
                                        else
                                        {
                                            nCacheCode = AutoloaderCacheCode.Error;
                                            PostMessage(Resources.Strings.ErrorAnotherWriteLockWasCreatedToTheCache, "GetWriteLock");
                                        }
                                    }
                                    else
                                    {
                                        //Only my lock exists, also before the lock is set, the files needd to be cleaned
                                        //This should only garantee that I have the only write lock and the time to clean the cache
                                        if (DeleteOldFiles)
                                        {
                                            // As sole writer it deletes every other file in the
                                            // folder, old chunks, version file and read locks, so
                                            // readers reject the folder until the new version file
                                            // is written after the last chunk.
                                            foreach (FileInfo toDelete in fi.Directory.GetFiles())
                                            {
                                                //if the file is not the lock or the write lock for the user then delete the file
                                                if (toDelete.Name != fi.Name)
                                                {
                                                    this.DeleteFile(toDelete);
                                                }
                                            }
                                        }
                                        // The full lock path is returned to the caller, which
                                        // deletes it when the file is finished.
                                        WriteLock = fi.FullName;
                                        nCacheCode = AutoloaderCacheCode.Success;
                                    }
                                }
                                else
                                {
                                    //Someone improperly removed the write lock since it cannot be found
                                    nCacheCode = AutoloaderCacheCode.Error;
                                    PostMessage(Resources.Strings.ErrorTheWriteLockWasImproperlyRemoved, "GetWriteLock");
                                }
                            }
                        }
                        else
                        {
                            //Problems found trying to create the write lock, can be caused when multiple instances are fighting to create the file
                            //if another write lock is created then try to get a read lock
                            if (this.WriteLockExists(sWriteFileWithFullPath))
                            {
                                nCacheCode = AutoloaderCacheCode.NeedReadLock;
                            }
                            else
                            {
                                nCacheCode = AutoloaderCacheCode.Error;
                                PostMessage(Resources.Strings.ErrorAWriteLockCouldNotBeCreated, "GetWriteLock");
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // Exceptions are retried five times with 500 ms pauses and logged each time;
                    // the last one returns Error.
                    retryCounter--;
                    if (retryCounter == 0)
                    {
                        nCacheCode = AutoloaderCacheCode.Error;
                        PostMessage(Resources.Strings.ErrorAWriteLockCouldNotBeCreated, "GetWriteLock");
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage(Resources.Strings.ErrorObtainingWriteLockTryingAgain, "GetWriteLock");
                        PostMessage(ex.Message, ex.Source);
                    }
                }
            }

            return nCacheCode;
        }

        private bool CreateFile(string FileName, string sFileData)
        {
            // Text-only overload used for lock files and the version file.
            return this.CreateFile(FileName, sFileData, null);
        }

        private bool CreateFile(string FileName, string sFileData, byte[] FileData)
        {
            FileInfo fi = new FileInfo(FileName);
            int retryCounter = LOOP_COUNTER;
            bool bResult = false;
            bool bCreateFile = false;

            while (!bCreateFile)
            {
                try
                {
                    // Byte content takes precedence over text; with neither, nothing is written
                    // yet the call reports success. Write errors are retried five times with 500
                    // ms pauses, logging each, then false is returned.
                    if (FileData != null)
                    {
                        File.WriteAllBytes(fi.FullName, FileData);
                    }
                    else if (!string.IsNullOrEmpty(sFileData))
                    {
                        File.WriteAllText(fi.FullName, sFileData);
                    }

                    bResult = true;
                    bCreateFile = true;
                }
                catch (System.Exception ex)
                {
                    retryCounter--;
                    if (retryCounter == 0)
                    {
                        bCreateFile = true;
                        PostMessage(string.Format(Resources.Strings.ErrorCouldNotCreateFile01, fi.Name, Resources.Strings.Exiting), "CreateFile");
                        PostMessage(ex.Message, ex.Source);
                    }
                    else
                    {
                        System.Threading.Thread.Sleep(500);
                        PostMessage(string.Format(Resources.Strings.ErrorCouldNotCreateFile01, fi.Name, Resources.Strings.TryingAgain), "CreateFile");
                        PostMessage(ex.Message, ex.Source);
                    }
                }
            }

            return bResult;
        }

        public AutoloaderCacheCode GetReadLock(ref string ReadLock, string CachePath, string FileFormat, int FileCount, string FileVersion)
        {
            AutoloaderCacheCode nCacheCode = AutoloaderCacheCode.Error;
            Guid myGuid = Guid.NewGuid();

            nCacheCode = AutoloaderCacheCode.None;

            while (nCacheCode == AutoloaderCacheCode.None)
            {
                // Any live write lock sends the caller back with NeedReadLock so it can wait and
                // retry.
                if (this.WriteLockExists(CachePath))
                {
                    //if a write looks is detected try to get the readlock again
                    nCacheCode = AutoloaderCacheCode.NeedReadLock;
                }
                else
                {
                    string sReadFileName = myGuid.ToString() + READ_LOCK_EXT;
                    FileInfo fi = new FileInfo(CachePath + "\\" + sReadFileName);

                    if (!fi.Directory.Exists)
                    {
                        nCacheCode = AutoloaderCacheCode.Error;
                        PostMessage(Resources.Strings.ErrorTheCacheDirectoryIsNoLongerAvailable, "GetReadLock");
                    }

                    // Before reading, the version file and chunk count are checked again, since a
                    // writer may have cleared the folder since IsCacheDataValid ran; a mismatch
                    // returns Error.
                    if (this.ValidateVersionFile(fi.Directory, FileVersion) != AutoloaderCacheCode.Success)
                    {
                        nCacheCode = AutoloaderCacheCode.Error;
                        PostMessage(Resources.Strings.ErrorTheVersionFileIsNoLongerValid, "GetReadLock");
                    }
                    else if (!this.ValidateCacheFileCount(fi.Directory, FileFormat, FileCount))
                    {
                        nCacheCode = AutoloaderCacheCode.Error;
                        PostMessage(Resources.Strings.ErrorTheCacheFilesHaveBeenAltered, "GetReadLock");
                    }
                    else
                    {
                        // delete file if old
                        if (fi.Exists)
                        {
                            // A leftover read lock with the same name is removed before a new one
                            // is written.
                            fi.Delete();
                        }

                        if (this.CreateFile(fi.FullName, System.Environment.MachineName))
                        {
                            // Write locks are checked once more after the read lock exists; if one
                            // appeared meanwhile the read lock is removed and NeedReadLock
                            // returned so the caller waits.
                            if (!WriteLockExists(fi.DirectoryName))
                            {
                                ReadLock = fi.FullName;
                                nCacheCode = AutoloaderCacheCode.Success;
                            }
                            else
                            {
                                //this means we failed creating the read lock because the write lock got started at the same time
                                if (DeleteFile(fi))
                                {
                                    nCacheCode = AutoloaderCacheCode.NeedReadLock;
                                }
                                else
                                {
                                    nCacheCode = AutoloaderCacheCode.Error;
                                    PostMessage(Resources.Strings.ErrorAWriteLockWasCreatedAsTheReadLockWasBeingCreated, "GetReadLock");
                                }
                            }
                        }
                        else
                        {
                            // A read lock that could not be written is retried by the caller as
                            // NeedReadLock.
                            nCacheCode = AutoloaderCacheCode.NeedReadLock;
                            //problems creating a read lock is due to fighting between other instances, so try again to create the read lock
                        }
                    }
                }
            }

            return nCacheCode;
        }

        public AutoloaderCacheCode GetFileCount(ref int FileCount, string CachePath, string FileFormat)
        {
            AutoloaderCacheCode nCacheCode = AutoloaderCacheCode.Error;

            // Error when the folder is missing, otherwise Success with the number of files
            // matching the chunk pattern.
            DirectoryInfo diCache = new DirectoryInfo(CachePath);
            if (diCache.Exists)
            {
                FileCount = this.GetFileCount(diCache, FileFormat);
                nCacheCode = AutoloaderCacheCode.Success;
            }

            return nCacheCode;
        }

        private string GenerateHashValue(string sFullFilePath)
        {
            // A missing file returns an empty string, which differs from any non-empty server
            // hash.
            if (new FileInfo(sFullFilePath).Exists == false)
            {
                return "";
            }

            System.Security.Cryptography.MD5 md5 = new System.Security.Cryptography.MD5CryptoServiceProvider();
            byte[] retVal = null;

            using (FileStream file = File.OpenRead(sFullFilePath))
            {
                retVal = md5.ComputeHash(file);
            }

            // The MD5 digest is hex-encoded in lowercase with two digits per byte, giving 32
            // characters; a byte 0x0a becomes 0a.
            StringBuilder stringBuilder = new StringBuilder(retVal.Length);
            for (int i = 0; i < retVal.Length; i++)
            {
                stringBuilder.Append(retVal[i].ToString("x2"));
            }

            return stringBuilder.ToString();
        }

        private void LoadProxySettings()
        {
            m_oProxy.LoadSettings();
        }



        #region Load Parameters

        private bool ParseConfigFile(string configFileDirectory, ref bool newConfigFile)
        {
            bool result = false;
            try
            {
                // The encrypted config is used only when both the encrypted updater config and the
                // IP config exist; otherwise the plain XML file is read.
                newConfigFile = NewConfigFileExist(configFileDirectory);
                if (newConfigFile)
                    ParseEncryptedConfigFile(configFileDirectory, CultureInfo.CurrentCulture.Name);
                else
                    ParseConfigFile(configFileDirectory);

                result = true;

                // UseWCF is chosen from the built server address ending with .svc in any letter
                // case.
                if (UpdateServer.ToLower().EndsWith(@".svc"))
                    UseWCF = true;
                else
                    UseWCF = false;

                SetMessageText(ApplicationName);
            }
            catch (System.Exception e)
            {
                // Errors are logged and rethrown, so callers see either true or an exception.
                result = false;
                AutoloaderUpdater.PostMessage(string.Format(Resources.Strings.Exception0, e.Message), "AutoloaderUpdater.ParseConfigFile");
                throw;
            }
            return result;
        }
        private void SetMessageText(string text)
        {
            // This can be called from the pool thread running the update, so it re-invokes itself
            // on the label's UI thread; only the [AppName] placeholder is replaced, so once it is
            // gone later calls change nothing.
            if (lblMessage.InvokeRequired)
            {
                lblMessage.Invoke(new Action<string>(SetMessageText), new object[] { text });
                return;
            }
            lblMessage.Text = lblMessage.Text.Replace("[AppName]", text);
        }
        private bool NewConfigFileExist(string configFileDirectory)
        {
            bool result = true;
            // True only when both the encrypted updater config and the IP config exist in the
            // folder.
            var fiEncryptedConfig = new FileInfo(configFileDirectory + EncryptedConfigFile);
            var fiIPConfig = new FileInfo(configFileDirectory + AutoloaderIPConfig);
            ArrayList al = new ArrayList();
            al.Add(fiEncryptedConfig);
            al.Add(fiIPConfig);
            foreach (FileInfo fi in al)
            {
                if (!fi.Exists)
                {
                    result = false;
                    break;
                }
            }
            return result;
        }

        private void ParseConfigFile(string configFileDirectory)
        {
            XmlTextReader reader = new XmlTextReader(configFileDirectory + ConfigFile);

            // XmlResolver is null, so external entities and DTDs referenced by the file are not
            // fetched.
            reader.WhitespaceHandling = WhitespaceHandling.None;
            reader.XmlResolver = null;
            XmlDocument doc = new XmlDocument(); //Load a document from the config file

            doc.Load(reader);

            this.ProcessTree(doc.DocumentElement);

            // The server address is the plain concatenation of the two attributes, so any
            // separator between them has to be part of one of the values.
            UpdateServer = RemoteServer1 + AutoloaderService;
        }

        private void ParseEncryptedConfigFile(string configFileDirectory, string currentCultureName)
        {
            DirectoryInfo di = new DirectoryInfo(configFileDirectory);
            FileInfo[] configFiles = di.GetFiles("*.config.enc");
            FileInfo[] autoloaderConfigFiles = di.GetFiles("*.config");


            Encryption _encryption = new Encryption();
            // Plain config lists: files for the AutoloaderIP name, then those for
            // BaseCampAutoloaderIP, each ordered by Encryption.GetOrderedConfigFiles.
            List<FileInfo> lstOrderedConfigFiles = ZALDETIA.AutoloaderLib.Encryption.GetOrderedConfigFiles(autoloaderConfigFiles, "AutoloaderIP", ".config", false);
            List<FileInfo> lstOrderedBaseCampConfigFiles = ZALDETIA.AutoloaderLib.Encryption.GetOrderedConfigFiles(autoloaderConfigFiles, "BaseCampAutoloaderIP", ".config", true);
            lstOrderedConfigFiles.AddRange(lstOrderedBaseCampConfigFiles);


            List<FileInfo> lstOrderedEncryptFiles = ZALDETIA.AutoloaderLib.Encryption.GetOrderedConfigFiles(configFiles, "AutoloaderUpdater", ".config.enc", false);
            // Encrypted updater configs from Localizations\<culture name> are appended after the
            // main ones when that folder exists and holds any.
            DirectoryInfo diI18N = new DirectoryInfo(configFileDirectory + "\\Localizations\\" + currentCultureName);
            FileInfo[] i18NconfigFiles;
            if (diI18N.Exists)
            {
                i18NconfigFiles = diI18N.GetFiles("*.config.enc");
                if (i18NconfigFiles != null && i18NconfigFiles.Length > 0)
                {
                    lstOrderedEncryptFiles.AddRange(ZALDETIA.AutoloaderLib.Encryption.GetOrderedConfigFiles(i18NconfigFiles, "AutoloaderUpdater", ".config.enc", true));
                }
            }


            // DecryptAndUpdateIP turns both lists into one XML string, which is processed exactly
            // like the plain config.
            string configFileContent = _encryption.DecryptAndUpdateIP(lstOrderedEncryptFiles, lstOrderedConfigFiles);
            XmlDocument doc = new XmlDocument(); //Load a document from the config file
            doc.LoadXml(configFileContent);
            this.ProcessTree(doc.DocumentElement);
            UpdateServer = RemoteServer1 + AutoloaderService;
        }

        private void ProcessTree(System.Xml.XmlNode node)
        {
            if (node != null)
            {
                // Walks the XML depth-first, each node before its children, so an attribute that
                // appears on several elements keeps the value from the last one in document order.
                this.ProcessNode(node);
            }

            if (node.HasChildNodes)
            {
                node = node.FirstChild;
                while (node != null)
                {
                    this.ProcessTree(node);
                    node = node.NextSibling;
                }
            }
        }

        private void ProcessNode(XmlNode node)
        {
            // Only element nodes are read; attribute names are matched case-sensitively and
            // unknown ones are ignored.
            if (XmlNodeType.Element == node.NodeType)
            {
                foreach (XmlNode attr in node.Attributes)
                {
                    switch (attr.Name)
                    {
                        case "RemoteServer1":
                            RemoteServer1 = attr.Value;
                            break;
                        case "AutoloaderService":
                            AutoloaderService = attr.Value;
                            break;
                        case "ApplicationName":
                            ApplicationName = attr.Value;
                            break;
                        case "AllowDataCaching":
                            // bool.TryParse sets the field to false when the value is not a valid
                            // boolean.
                            bool.TryParse(attr.Value, out this.m_bAllowDataCaching);
                            break;
                        case "CacheDirectory":
                            this.m_sCachePath = attr.Value;
                            break;
                        case "WCFHttpsViaProxy":
                            bool.TryParse(attr.Value, out this.m_bWCFHttpsViaProxy);
                            break;
                        case "WCFMaxMessageSize":
                            // int.Parse throws on a non-numeric value; the exception passes
                            // through ParseConfigFile and aborts the update.
                            m_iWCFMaxMessageSize = int.Parse(attr.Value);
                            break;
                        case "WCFTimeOutMinutes":
                            int timeOutMinutes;
                            // An invalid number is ignored here and the previous value stays.
                            if (int.TryParse(attr.Value, out timeOutMinutes))
                            {
                                m_iWCFTimeOutMinutes = timeOutMinutes;
                            }
                            break;
                        //this feature was required when users did not want all of the BC files removed at shut down
                        case "SaveBaseCampFilesForXDays":
                            int saveBCfilesDays;
                            // An invalid day count leaves the constructor default of 5 or an
                            // earlier value.
                            if (int.TryParse(attr.Value, out saveBCfilesDays))
                            {
                                m_iSaveBaseCampFilesForXDays = saveBCfilesDays;
                            }
                            break;
                    }
                }
            }
        }
        #endregion



        //--------------------------------------------------------------------------------------------------------------------------------
        // WCF functions
        //--------------------------------------------------------------------------------------------------------------------------------

        private ZALDETIA.WCF.IAutoloaderServicesWCF GetIAutoloaderServicesWCF(Boolean UseMTOM)
        {
            // Builds a new client on every call. The string, array and received-message limits all
            // use m_iWCFMaxMessageSize.
            var foo = new System.ServiceModel.WSHttpBinding();
            foo.ReaderQuotas.MaxStringContentLength = this.m_iWCFMaxMessageSize;
            foo.ReaderQuotas.MaxArrayLength = this.m_iWCFMaxMessageSize;
            foo.MaxReceivedMessageSize = this.m_iWCFMaxMessageSize;

            // Transport security is used when the address begins with HTTPS in any case, none
            // otherwise.
            if (this.UpdateServer.ToUpper().StartsWith("HTTPS"))
            {
                foo.Security.Mode = System.ServiceModel.SecurityMode.Transport;
            }
            else
            {
                foo.Security.Mode = System.ServiceModel.SecurityMode.None;
            }

            System.ServiceModel.EndpointAddress bar;
            // With MTOM the endpoint gets /MTOM appended and the send timeout comes from the
            // config only when it is more than one minute; the text encoding keeps the binding's
            // default timeout. Every call shown passes false.
            if (UseMTOM)
            {
                foo.MessageEncoding = System.ServiceModel.WSMessageEncoding.Mtom;
                if (this.m_iWCFTimeOutMinutes > 1)
                {
                    foo.SendTimeout = new TimeSpan(0, this.m_iWCFTimeOutMinutes, 0);
                }

                bar = new System.ServiceModel.EndpointAddress(this.UpdateServer + "/MTOM");
            }
            else
            {
                foo.MessageEncoding = System.ServiceModel.WSMessageEncoding.Text;
                bar = new System.ServiceModel.EndpointAddress(this.UpdateServer);
            }

            // The proxy flag from the config goes to the factory together with the binding and
            // endpoint.
            return IAutoloaderServicesWCFStatic.CreateIAutoloaderServicesWCF(this.m_bWCFHttpsViaProxy, foo, bar);
        }

    }
}
