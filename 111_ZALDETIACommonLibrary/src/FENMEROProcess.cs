using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using ZALDETIA.AutoloaderLib.Credentials;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Supports launching other FENMERO apps
    /// </summary>
    public static class FENMEROProcess
    {
        #region Constants

        /// <summary>
        /// Minimum version that supports sending creds over named pipes
        /// </summary>
        private const Int32 MinimumIPCVersion = 3033;

        /// <summary>
        /// Minimum Pkg tools version that supports sending creds over named pipes
        /// </summary>
        private const Int32 MinimumIPCVersionPKTools = 3042;

        #endregion Constants

        #region Launch

        /// <summary>
        /// Launches another FENMERO app
        /// </summary>
        /// <param name="param"></param>
        public static FENMEROLaunchProcessResult Launch(FENMEROLaunchProcessParams param)
        {
            String fileToLaunch = GetFileToLaunch(param.LocationOfExecutable, param.TargetApp);

            //check that executable exists
            if(File.Exists(fileToLaunch))
            {
                //make sure app supports ipc
                var ipcStatus = CheckIPC(fileToLaunch, param.TargetApp);

                //build launch params
                String launchParams = BuildLaunchParams(param, ipcStatus);

                //build process start info
                ProcessStartInfo processStartInfo = new ProcessStartInfo();
                processStartInfo.FileName = fileToLaunch;
                processStartInfo.Arguments = launchParams;
                if (!String.IsNullOrEmpty(param.WorkingDirectory))
                {
                    processStartInfo.WorkingDirectory = param.WorkingDirectory; 
                }

                // Start the process
                Process process = null;
                if (ipcStatus == IPCStatus.True)
                {
                    //get new server id
                    String serverID = NamedPipesCredentialsExchangeServer.GetNewServerID();


                    //append server id to launch params
                    processStartInfo.Arguments += " " + NamedPipesCredentialsExchangeServer.CommandLineParamName + serverID.ToString();
                    process = RunWithIPCServer(processStartInfo, param, serverID);
                }
                else
                {
                    process = Process.Start(processStartInfo);
                }

                //if process wasnt requested, dispose of it
                if (!param.IncludeProcessInResults && process != null)
                {
                    process.Dispose();
                    process = null;
                }

                return new FENMEROLaunchProcessResult(FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.Success, process);

            }

            //failed to launch file, check if there is an alternate

            if (param.SecondaryApp != Application.NotSet)
            {
                //try alternate app
                param.TargetApp = param.SecondaryApp;
                param.SecondaryApp = Application.NotSet;

                //recursively call until either launch or we get to a point where secondary is not set
                return Launch(param);
            }

            //if we got to here all attempted launches failed
            return new FENMEROLaunchProcessResult(FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.FileNotFound, null);
        }

        /// <summary>
        /// Gets the application exe name for a particular application
        /// </summary>
        /// <param name="app"></param>
        /// <returns></returns>
        public static String GetApplicationExeName(Application app)
        {
            switch (app)
            {
                case Application.AutoloaderUpdater:
                    return "AutoloaderUpdater.exe";
                case Application.Centerpoint:
                    return "ParadigmPlus.exe";
                case Application.CalnoVio:
                    return "Calnovio.exe";
                case Application.PKEditor:
                    return "ZalnoTix.exe";
                case Application.Autoloader:
                    return "Autoloader.exe";
                case Application.BomGenerator:
                    return "BOM Generator.exe";
                case Application.PKTestHarness:
                    return "PKTestHarness.exe";
                case Application.CreateLocalDatabase:
                    return "CreateLocalDatabase.exe";

                default:
                    throw new Exception("Unhandled application " + app.ToString());
            }
        }

        /// <summary>
        /// Runs the process passed in
        /// </summary>
        /// <param name="psi"></param>
        /// <param name="param"></param>
        /// <param name="serverID"></param>
        /// <returns></returns>
        static private Process RunWithIPCServer(ProcessStartInfo psi, FENMEROLaunchProcessParams param, String serverID)
        {
            NamedPipesCredentialsExchangeServer credExchangeServer = new NamedPipesCredentialsExchangeServer();

            //start server
            credExchangeServer.StartServer(new UserInfoServer(param.UserName, param.Password, serverID));

            //start process
            Process process = Process.Start(psi);

            int tickMonitor = 0;

            while(credExchangeServer.IsRunning)
            {
                //exit after 30 secs
                if (tickMonitor >= 30000)
                {
                    //abort server
                    try
                    {
                        credExchangeServer.Abort();
                    }
                    catch
                    {
                        //swallow any errors
                    }
                    
                    break;
                }

                Thread.Sleep(100);
                tickMonitor += 100;
            }

            return process;
        }

        /// <summary>
        /// Checks an exe, to see if it supports ipc, based on the version and exe name
        /// </summary>
        /// <param name="file"></param>
        /// <param name="app"></param>
        /// <returns></returns>
        private static IPCStatus CheckIPC(String file, Application app)
        {
            try
            {
                var fileVersionInfo = FileVersionInfo.GetVersionInfo(file);

                //special handling for pktestharness/createlocaldatabase apps
                if (app == Application.CreateLocalDatabase || app == Application.PKTestHarness)
                {
                    //check exe minimum version
                    if (fileVersionInfo.FileMajorPart >= MinimumIPCVersionPKTools)
                    {
                        return IPCStatus.True;
                    }
                    return IPCStatus.False;
                }

                //check exe minimum version
                if (fileVersionInfo.FileMajorPart >= MinimumIPCVersion)
                {
                    return IPCStatus.True;
                }
                return IPCStatus.False;
            }
            catch
            {
                return IPCStatus.Error;
            }
        }

        /// <summary>
        /// Builds the launch params to be passed to the launching process
        /// </summary>
        /// <param name="param"></param>
        /// <param name="ipcStatus"></param>
        /// <returns></returns>
        private static String BuildLaunchParams(FENMEROLaunchProcessParams param, IPCStatus ipcStatus)
        {
            StringBuilder sb = new StringBuilder();

            Application toTest = param.TargetApp;
            switch (toTest)
            {
                //special handling for these apps
                case Application.AutoloaderUpdater:
                case Application.Autoloader:
                case Application.Centerpoint:
                case Application.CalnoVio:
                case Application.PKEditor:
                case Application.BomGenerator:
                case Application.PKTestHarness:
                case Application.CreateLocalDatabase:
                    switch (ipcStatus)
                    {
                        case IPCStatus.True:
                            sb.Append("NA NA ");
                            break;
                        case IPCStatus.False:
                        case IPCStatus.Error:
                            sb.Append(param.UserName);
                            sb.Append(" ");
                            sb.Append(param.Password);
                            sb.Append(" ");
                            break;
                    }
                    break;
            }

            //add any additional params
            foreach (String s in param.AdditionalParamaters)
            {
                sb.Append(s);
                sb.Append(" ");
            }

            return sb.ToString();
        }

        /// <summary>
        /// Returns the file to launch
        /// </summary>
        /// <param name="filePath"></param>
        /// <param name="app"></param>
        /// <returns></returns>
        private static String GetFileToLaunch(String filePath, Application app)
        {
            return Path.Combine(filePath, GetApplicationExeName(app));
        }

        /// <summary>
        /// Enumeration of apps that can be launched
        /// </summary>
        public enum Application
        {
            NotSet,
            AutoloaderUpdater,
            Autoloader,
            Centerpoint,
            CalnoVio,
            PKEditor,
            BomGenerator,
            PKTestHarness,
            CreateLocalDatabase
        }

        #endregion Launch


    }

    #region Supporting Classes

    /// <summary>
    /// Result object for process launch
    /// </summary>
    public class FENMEROLaunchProcessResult
    {
        public FENMEROLaunchProcessResult(FENMEROLaunchProcessResults result, System.Diagnostics.Process process)
        {
            Result = result;
            Process = process;
        }

        public Process Process { get; private set; }

        public FENMEROLaunchProcessResults Result { get; set;}

        public enum FENMEROLaunchProcessResults
        {
            Success,
            FileNotFound,
            LaunchProcessFailedAccessDenied = 2
        }
    }

    /// <summary>
    /// Information that needs to be passed to FENMEROProcess to launch a process
    /// </summary>
    public class FENMEROLaunchProcessParams
    {
        /// <summary>
        /// CTOR. Defaults AdditionalParamaters
        /// </summary>
        public FENMEROLaunchProcessParams()
        {
            AdditionalParamaters = new List<string>();
        }

        public String UserName { get; set; }
        public String Password { get; set; }
        public String LocationOfExecutable { get; set; }
        public String WorkingDirectory { get; set; }
        public List<String> AdditionalParamaters { get; set; }
        public FENMEROProcess.Application TargetApp { get; set; }
        public FENMEROProcess.Application SecondaryApp { get; set; }
        public Boolean IncludeProcessInResults { get; set; }
    }

    /// <summary>
    /// Marks a class as supporting IPC creds passing.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class SupportIPCCredentialsAttribute : System.Attribute
    {

    }

    #endregion Supporting Classes

}
