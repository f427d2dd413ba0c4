using System;
using System.IO;
using System.Diagnostics;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Runtime.Remoting;
using System.Web;
using System.Windows.Forms;
using System.Management;
using System.Net.Sockets;
using System.Threading;
using System.Xml;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.AutoloaderLib.Credentials;
using UserInfo = ZALDETIA.AutoloaderLib.Credentials.UserInfo;
using ZALDETIA.AutoloaderLib.Resources;
using System.Linq;
using System.Text;
using System.ServiceProcess;
using System.Security.Principal;


namespace ZALDETIA.Autoloader
{
    public partial class Autoloader
    {
        #region Members

        /// <summary>
        /// Gets or sets the password expiration date for the password to validate with the web service.
        /// </summary>
        public DateTime PasswordExpirationDate { set; get; }

        #endregion

        private static void ThrottlingTimer(object sender)
        {
            Autoloader al = (Autoloader)sender;

            try
            {
                // Disposing the static timer from its own callback stops any further ticks once
                // the update is complete. Until then, every tick re-posts this session's throttle
                // record as InProgress.
                if (bIsUpdateCompleted)
                    Autoloader.oThrottlingTimer.Dispose(); // no need for this timer anymore
                else
                    al.oAutoloaderLib.InsertOrUpdateAutoloaderThrottleRecord(al.UpdateServer, al.SessionID, System.Convert.ToString(al.m_gMachineID), System.Convert.ToInt32(Progress.InProgress));
            }
            catch { } // updateservers will drop non-communicative autoloaders eventually... so lets not generate any throwable errors, but instead let ourselves continue on our merry way. That's my lemma, broski.

        }

        /// <summary>
        /// Checks specifically for PK ONLY updates.  If the user has declined the update, considered this completed.
        /// If the user has not declined the update, but there are update found in the autoloadermanifest files, just return false sine it
        /// will get picked up in the normal course of the update process.
        /// </summary>
        /// <returns>Returns false if UI updates found</returns>
        static private bool CheckForPKOnlyUpdates(Autoloader al)
        {
            // been given the go ahead flag
            bool bUpdatesAvailable = false;

            // pk updates have their own prompt.. which doesn't get triggered if there are other things that the autoloader needs to update first.. like itself.
            // eg/ its finicky to put in the heirarchical update sequence that autoloaders need to follow.
            bool bPKUpdatesExist = false;
            int iLatestPKVersion = 0;

            try
            {

                string strCompleteAutoloaderManifestFile = Path.Combine(al.RootDirectory, "AutoloaderManifest.xml");
                FileInfo oFile = new FileInfo(strCompleteAutoloaderManifestFile);

                
                if (oFile.Exists)
                {
                    // This will check for manifest files that haven't been applied
                    XmlDocument xmlManifestData = new XmlDocument();

                    xmlManifestData.Load(strCompleteAutoloaderManifestFile);

                    if (xmlManifestData.DocumentElement != null)
                    {
                        // Only element children are looked at, so comments and whitespace nodes in
                        // the manifest are ignored.
                        foreach (XmlNode node in xmlManifestData.DocumentElement.ChildNodes)
                        {
                            if (node.NodeType == XmlNodeType.Element)
                            {
                                // Check the status on the node
                                if (node.Attributes["status"] != null && node.Attributes["status"].Value.Equals("open", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    // this is a pk only update
                                    if (node.Name == "ProductKnowledge")
                                    {
                                        if (node.Attributes["newversion"] != null)
                                        {
                                            // When TryParse fails it writes 0 to iLatestPKVersion.
                                            // If several ProductKnowledge nodes are open, the last
                                            // one read decides the version shown.
                                            Int32.TryParse(node.Attributes["newversion"].Value, out iLatestPKVersion);
                                        }

                                        bPKUpdatesExist = true;
                                    }
                                    else
                                        bUpdatesAvailable = true;
                                }
                                else if (!bUpdatesAvailable && node.Name.Equals("Files", StringComparison.InvariantCultureIgnoreCase))
                                    bUpdatesAvailable |= node.ChildNodes.Count > 0;
                                else if (!bUpdatesAvailable && node.Name.Equals("PKVendorClientDBs", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    foreach (XmlNode childNode in node.ChildNodes)
                                    {
                                        if (childNode.Attributes["status"] != null && childNode.Attributes["status"].Value.Equals("open", StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            bUpdatesAvailable = true;
                                            break;
                                        }
                                    }
                                }
                                else if (!bUpdatesAvailable && node.Name.Equals("Configurators", StringComparison.InvariantCultureIgnoreCase))
                                {
                                    XmlNode versionNode = node.SelectSingleNode(".//ConfiguratorType/Version");
                                    if (versionNode != null && versionNode.Attributes["status"] != null && versionNode.Attributes["status"].Value.Equals("open", StringComparison.InvariantCultureIgnoreCase))
                                        bUpdatesAvailable = true;
                                }
                            }
                        }
                    }
                }


                // The prompt appears only when an open ProductKnowledge node exists. The default
                // button is No, so pressing Enter declines. A missing or unparsable newversion
                // shows as 0 in the message.
                if (bPKUpdatesExist && MessageBox.Show(String.Format(Strings.AnUpdatedPKIsAvailble, iLatestPKVersion.ToString()), Strings.UpdatePK, MessageBoxButtons.YesNo, MessageBoxIcon.None, MessageBoxDefaultButton.Button2) == System.Windows.Forms.DialogResult.No)
                {
                    al.oAutoloaderLib.PostMessageToLogFile("User declined PK update.", "Autoloader.CheckForPKOnlyUpdates", false);
                    al.m_bPKUpdateDeclined = true;
                }
            }
            catch (Exception e)
            {
                // Any failure while reading the manifest is logged and swallowed. The return then
                // rests on whatever flags were set before the exception.
                al.oAutoloaderLib.PostMessageToLogFile("Error occurred trying to check for PKUpdate: " + e.Message, "Autoloader.CheckForPKOnlyUpdates", true);
            }

            // Returns true when any non-PK update is pending, or when the user did not decline the
            // PK prompt. It returns false only when nothing but a PK update is open and the user
            // answered No. The flag is read from the instance, so a decline set earlier also
            // counts here.
            return bUpdatesAvailable || !al.m_bPKUpdateDeclined; // no updates available, then no PK updates available or user declined update.
        }

        /// <summary>
        /// Handles observing and receiving inter-process credentials from any appliation that may be launching the autoloader in normal ops mode, rather than silent mode.
        /// </summary>
        /// <returns>Decrypted, decompressed login credential information from the calling application.</returns>
        private static UserInfo ObtainCredentials(string server)
        {
            NamedPipesCredentialsExchangeClient client = new NamedPipesCredentialsExchangeClient();
            return client.ReadData(server, ProcessCleanUpTime);
        }

        /// <summary>
        /// Responsible for launching a main FENMERO process that the user mousses around in... anything that is not a major update.
        /// </summary>
        /// <param name="ApplicationType">Which application is to be launched</param>
        /// <param name="UserName">The username of the user launching the application</param>
        /// <param name="Password">The password of the user launching the application</param>
        /// <param name="SkipAutoloader">Launching the secondary app will skip the autoloader after the app closes</param>
        private static void LaunchApplication(string ApplicationType, string UserName, string Password, bool SkipAutoloader, QuotingApplicationUI QuotingAppUI)
        {
            //So we KNOW where we are... OUR LOCATION ... whatever WE are at the time of this call...
            string OurCurrentLocation = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

            //Start building our parameters in the fenmeroStruct
            FENMEROLaunchProcessParams fenmeroStruct = new FENMEROLaunchProcessParams();
            fenmeroStruct.LocationOfExecutable = OurCurrentLocation;
            fenmeroStruct.UserName = UserName;
            fenmeroStruct.Password = Password;

            switch (ApplicationType.ToUpperInvariant())
            {
                // The default shares this case, so an unknown ApplicationType launches Centerpoint
                // with the same arguments.
                case CENTERPOINT:
                default:
                    fenmeroStruct.TargetApp = FENMEROProcess.Application.Centerpoint;

                    //Added param so we don't accidentally infinite loop autoloaders
                    fenmeroStruct.AdditionalParamaters.Add("AutoloaderProcess");
                    if (SkipAutoloader)
                        fenmeroStruct.AdditionalParamaters.Add("SkipAutoloader");
                    if (QuotingAppUI != QuotingApplicationUI.Unspecified)
                        fenmeroStruct.AdditionalParamaters.Add(QuotingAppUI == QuotingApplicationUI.CenterPoint ? "runcenterpoint" : "runtouchquote");
                    break;
                case CALNOVIO:
                    fenmeroStruct.TargetApp = FENMEROProcess.Application.CalnoVio;
                    fenmeroStruct.SecondaryApp = FENMEROProcess.Application.Centerpoint;

                    //Added param so we don't accidentally infinite loop autoloaders
                    fenmeroStruct.AdditionalParamaters.Add("AutoloaderProcess");
                    if (SkipAutoloader)
                        fenmeroStruct.AdditionalParamaters.Add("SkipAutoloader");
                    break;
                case PPEDITOR:
                    fenmeroStruct.TargetApp = FENMEROProcess.Application.PKEditor;

                    //Added param so we don't accidentally infinite loop autoloaders
                    fenmeroStruct.AdditionalParamaters.Add("AutoloaderProcess");
                    if (SkipAutoloader)
                        fenmeroStruct.AdditionalParamaters.Add("SkipAutoloader");
                    break;
                case BOMGENERATOR:
                    fenmeroStruct.TargetApp = FENMEROProcess.Application.BomGenerator;

                    //Added param so we don't accidentally infinite loop autoloaders
                    fenmeroStruct.AdditionalParamaters.Add("AutoloaderProcess");
                    if (SkipAutoloader)
                        fenmeroStruct.AdditionalParamaters.Add("SkipAutoloader");
                    break;
                // The service is started here, but TargetApp stays None, so the FENMEROProcess.Launch
                // below is skipped.
                case AUTOLOADERSERVICE:
                    ServiceController sc = new ServiceController { MachineName = ".", ServiceName = "FENMERO Autoloader Service" };
                    sc.Start();
                    break;
                // These names launch nothing. TargetApp stays None and no process is started.
                case NONE:
                case APP_ME:
                case APP_BC_RUN:
                    break;
            }
            
            // Only cases that set a TargetApp reach FENMEROProcess.Launch.
            if (fenmeroStruct.TargetApp != FENMEROProcess.Application.NotSet)
            {
                //Call the FENMEROProcessMgt method which will start the autoloader to launch this new CenterPoint process in a separate thread
                FENMEROProcess.Launch(fenmeroStruct);
            }
        }

        /// <summary>
        /// Obtains a version string from the RootDirectory/FENMERO_App.ver file that lists the version of the application we're launching
        /// </summary>
        /// <param name="RootDirectory">The root of the application we're looking for.</param>
        /// <returns>The version string if found, or or an empty string if not.</returns>
        private static string GetAppVersion(string RootDirectory)
        {
            if (File.Exists(RootDirectory + "\\FENMERO_App.ver"))
            {
                string[] verLines = File.ReadAllLines(RootDirectory + "\\FENMERO_App.ver");
                if (verLines.Length > 0)
                    return verLines[0];
            }
            return String.Empty;
        }

        private void tmrHeartbeat_Tick(object sender, EventArgs e)
        {
            UpdateHeartbeatFile();

        }

        private void UpdateHeartbeatFile()
        {
            // The lock keeps timer ticks and other callers from writing the heartbeat file at the
            // same time. Write errors are ignored so that the timer keeps running.
            lock (m_oLocker)
            {
                try
                {
                    // A heartbeat of "now" is written on every tick. The file's contents, not only
                    // its existence, carry the last-alive time.
                    FileInfo f = new FileInfo(RootDirectory + "\\Heartbeat");
                    if (!f.Exists)
                    {
                        f.Create().Dispose();
                    }

                    // OpenWrite does not truncate the file. If a new timestamp is shorter than the
                    // old contents, the old trailing bytes remain. The encoding also writes its
                    // BOM through GetBytes only when GetPreamble is used, so the data here is the
                    // bare timestamp.
                    using (FileStream stream = f.OpenWrite())
                    {
                        UTF8Encoding encoding = new UTF8Encoding(true);
                        byte[] data = encoding.GetBytes(DateTime.Now.ToString(CultureInfo.InvariantCulture));
                        stream.Write(data, 0, data.Length);
                    }
                }
                catch { }
            }
        }

        private static void DeleteServiceFiles(string AppPath)
        {
            try
            {
                if (File.Exists(AppPath + "\\Heartbeat"))
                {
                    File.Delete(AppPath + "\\Heartbeat");
                }

                if (File.Exists(AppPath + "\\Cancel"))
                {
                    File.Delete(AppPath + "\\Cancel");
                }
            }
            catch { }
        }

        /// <summary>
        /// Notifies our FENMEROProcessMgt process that our updates are done, and that the normal operations should be launched.
        /// </summary>
        /// <param name="IsScheduledTask">If this autoloader is a scheduled task as a FENMERO service or not</param>
        /// <param name="UserName">Username of the current user</param>
        /// <param name="Password">Password of the current user</param>
        /// <param name="ApplicationName">The application to launch</param>
        /// <param name="IsSilentMode">If the autoloader is running in silent mode or not</param>
        /// <param name="VendorMode">Special mode for product structure vendor users.</param>
        /// <param name="QuotingAppUI">Include CenterPoint or Touch Quote UI at start-up.</param>
        private static void InitiateAutoloaderUpdater(bool IsScheduledTask, string UserName, string Password, string ApplicationName, bool IsSilentMode, bool VendorMode, QuotingApplicationUI QuotingAppUI)
        {
            //Build our parameters in our fenmeroStruct to hand off to our TokenLauncher
            FENMEROLaunchProcessParams fenmeroStruct = new FENMEROLaunchProcessParams();

            //Build the location of the executable
            fenmeroStruct.LocationOfExecutable = System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

            //Set our TargetApp to AutoloaderUpdater... so after we're completely done being an autoloader... we start the AutoloaderUpdater
            fenmeroStruct.TargetApp = FENMEROProcess.Application.AutoloaderUpdater;

            //Set the username
            fenmeroStruct.UserName = MakeArgumentStringValid(UserName);

            //Set the password
            fenmeroStruct.Password = MakeArgumentStringValid(Password);

            // A scheduled task passes a single combined argument. The interactive path below
            // passes positional arguments instead: application, silent flag as 0/1, vendor mode or
            // a quoted blank, then a literal 1.
            if (IsScheduledTask)
            {
                if (ApplicationName.ToUpperInvariant() == AUTOLOADERSERVICE)
                {
                    fenmeroStruct.AdditionalParamaters.Add("TerminalServicesAutoloaderService 1");
                }
                else
                {
                    fenmeroStruct.AdditionalParamaters.Add("TerminalServicesAutoloader 1");
                }
            }
            else
            {
                fenmeroStruct.AdditionalParamaters.Add(MakeArgumentStringValid(ApplicationName));
                fenmeroStruct.AdditionalParamaters.Add(Convert.ToInt32(IsSilentMode).ToString());
                // A quoted blank takes the empty slot so that the later positional arguments keep
                // their places.
                fenmeroStruct.AdditionalParamaters.Add(VendorMode ? "vendormode" : MakeArgumentStringValid(String.Empty));
                fenmeroStruct.AdditionalParamaters.Add("1");

                if (QuotingAppUI != QuotingApplicationUI.Unspecified)
                    fenmeroStruct.AdditionalParamaters.Add(QuotingAppUI == QuotingApplicationUI.CenterPoint ? "runcenterpoint" : "runtouchquote");
            }

            FENMEROProcess.Launch(fenmeroStruct);
        }

        /// <summary>
        /// Checks the string for a blank string, then returns a quoted blank if string == blank... else just returns the arg
        /// </summary>
        /// <param name="Argument">A string arg you want to check to make sure it's not empty / or null</param>
        /// <returns></returns>
        private static string MakeArgumentStringValid(string Argument)
        {
            // A null or empty value becomes two double-quote characters. This keeps an argument
            // slot present on the command line instead of dropping it.
            if (String.IsNullOrEmpty(Argument))
                return @""""""; //weird syntax for a quoted string
            return Argument;
        }

        private static void CreateNoLoginsFile(Autoloader al)
        {
            string generatedPath = Process.GetCurrentProcess().MainModule.FileName;
            // Everything up to and including the last backslash of the executable path, which is
            // the directory with a trailing separator.
            string basePath = generatedPath.Substring(0, generatedPath.LastIndexOf("\\")) + @"\";

            //keey in sync with TSALManager
            File.WriteAllText(basePath + "AUTOLOADER_LOCK", DateTime.Now.ToString());
            LockFilePath = basePath + "AUTOLOADER_LOCK";
        }

        private static void DeleteNoLoginsFile()
        {
            try
            {
                // This is safe to call when no lock file was ever created, and delete errors are
                // ignored.
                if (!String.IsNullOrEmpty(LockFilePath) && File.Exists(LockFilePath))
                    File.Delete(LockFilePath);
            }
            catch { }
        }

        private static void WarnAndShutDownTerminalServicesCP(Autoloader al)
        {
            string AutoloaderPath = Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName);

            DirectoryInfo PortFilesDirectory = new DirectoryInfo(al.oAutoloaderLib.PortsFilesDirectory);

            //dont really need this since this section should only be invoked if this directory exists... but just in case..
            if (!PortFilesDirectory.Exists)
                System.IO.Directory.CreateDirectory(al.oAutoloaderLib.PortsFilesDirectory);

            Type AutoloaderMessageType = LoadMessageClass(AutoloaderPath);

            List<Process> cpProcesses = AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("ParadigmPlus", Process.GetProcesses(), new List<string> { AutoloaderPath });
            if (cpProcesses.Count > 0)
            {
                //we have CP running... tell all of the CP instances to display the warning alert to the user. They will eventually schedule their own shutdown when properly notified.
                List<int> CP_PortFileNames = new List<int>();

                // Only files whose names parse as integers count as port files. Each name is taken
                // as the TCP port of one running CP instance.
                foreach (FileInfo fi in PortFilesDirectory.GetFiles())
                {
                    int PortID;
                    if (Int32.TryParse(fi.Name, out PortID))
                        CP_PortFileNames.Add(PortID);
                }

                DateTime Now = DateTime.Now;
                
                // Every CP instance is told the same shutdown time. That time is this many minutes
                // from now.
                DateTime ShutTime = Now.AddMinutes(Convert.ToDouble(al.oAutoloaderLib.MinutesFromWarningToShutdownForTS));
                foreach (int PortOfCP in CP_PortFileNames)
                {
                    IssueAlertToCP(ShutTime, PortOfCP, AutoloaderMessageType);
                }

                //Basically... we wait for the time indicated / dictated by the CP_TSAlertExpiresIn setting to let the user figure out what they're going to do about the impending shutdown
                Now = DateTime.Now;
                // The wait restarts from after the alerts were sent, so the total delay is
                // alert-sending time plus the configured minutes. The wait sleeps in whole
                // minutes, so it can overrun by up to one minute. For example, 5 configured
                // minutes gives roughly 5 to 6 minutes of waiting.
                DateTime expireTime = Now.AddMinutes(Convert.ToDouble(al.oAutoloaderLib.MinutesFromWarningToShutdownForTS));
                while (DateTime.Now < expireTime)
                {
                    System.Threading.Thread.Sleep(TimeSpan.FromMinutes(1));
                }
            }
            
            //Now we make damn good and sure the alert dont exist... We'll kill any alert... I think this'll be sufficient, though, eh...
            //I hope so, the alternative is more complex logic than I care to delve into.
            cpProcesses.AddRange(AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("FENMEROImportantAlert",
                                                                                     Process.GetProcesses(),
                                                                                     new List<string> { AutoloaderPath }));
            // Any CP instances still running after the grace period are killed, along with any
            // alert windows from this directory. This kill step runs even when no CP was found.
            TerminateProcessesAbruptly(cpProcesses);

            //gogo delete the files... we dont need em anymore.

            List<string> PortsToRemove = new List<string>();
            // The directory is read again, so port files created during the wait are also removed.
            foreach (FileInfo fi in PortFilesDirectory.GetFiles())
            {
                int PortID;
                if (Int32.TryParse(fi.Name, out PortID))
                    PortsToRemove.Add(fi.FullName);
            }

            foreach (string PortFilePath in PortsToRemove)
                File.Delete(PortFilePath);
        }

        private static bool IssueAlertToCP(DateTime ShutdownTime, int PortNumber, Type oMessageClassType)
        {
            // Activator.GetObject only builds a remoting proxy. No connection is made until the
            // Invoke below, so failures appear there.
            object DummyFlagInstance = Activator.GetObject(oMessageClassType, @"tcp://localhost:" + PortNumber.ToString() + "/AlertWatcher");

            if (DummyFlagInstance != null)
            {
                try
                {
                    Type[] parameterTypes = { typeof(DateTime) };
                    MethodInfo sendAlertMethod = oMessageClassType.GetMethod(@"AlertWatcher", parameterTypes);

                    object[] p = { ShutdownTime };
                    sendAlertMethod.Invoke(DummyFlagInstance, p);

                    return true;
                }
                catch (SocketException se)
                {
                    //10061 is used if the host refused to accept the request... basically.
                    return se.ErrorCode == 10061;
                }
                catch
                {
                    return false;
                }
            }

            return false;
        }

        private static void TerminateProcessesAbruptly(List<Process> ProcessesToKill)
        {
            foreach (Process p in ProcessesToKill)
            {
                try
                {
                    if (!p.HasExited)
                        p.Kill();
                }
                catch { }
            }
        }

        private static Type LoadMessageClass(string AutoloaderPath)
        {
            string path = AutoloaderPath + @"\";

            // The assembly is loaded from its bytes, so the DLL file on disk is not held locked.
            if (File.Exists(path + @"AutoloaderWarningAlert.dll"))
                return Assembly.Load(File.ReadAllBytes(path + @"AutoloaderWarningAlert.dll")).GetType(@"AutoloaderRemoting.AutoloaderWarningAlert", true, true);

            // Without this assembly no CP instance can be warned. The shutdown sequence aborts
            // here, before any process is killed.
            throw new Exception("Autoloader-Centerpoint interprocess communications assembly " + path + "AutoloaderWarningAlert.dll is not found.");
        }

        private static bool IsAutoloaderRunning(ref string conflictingProcessName, string serviceAppPath)
        {
            bool bResult = false;
            try
            {
                // Order shouldn't matter...
                List<string> directoryList = new List<string> { Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName) };

                if (!string.IsNullOrEmpty(serviceAppPath))
                {
                    directoryList.Add(serviceAppPath);
                }

                Process[] allProcesses = Process.GetProcesses();

                // Count above 1 because this process itself matches the Autoloader name in its own
                // directory. Any other CP or updater process, even a single one, is a conflict.
                // The checks stop at the first match, so conflictingProcessName reports only that
                // one.
                if (bResult == false && AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("Autoloader", allProcesses, directoryList).Count > 1)
                {
                    conflictingProcessName = "Autoloader.exe";
                    bResult = true;
                }

                if (bResult == false && AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("ParadigmPlus", allProcesses, directoryList).Count > 0)
                {
                    conflictingProcessName = "ParadigmPlus.exe";
                    bResult = true;
                }

                if (bResult == false && AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("AutoloaderUpdater", allProcesses, directoryList).Count > 0)
                {
                    conflictingProcessName = "AutoloaderUpdater.exe";
                    bResult = true;
                }
            }
            catch (Exception ex)
            {
                // Every failure is rethrown under a single message, with the original error kept
                // as the inner exception.
                throw new Exception("DiagnosticsError", ex);
            }
            return bResult;
        }
    }
}
