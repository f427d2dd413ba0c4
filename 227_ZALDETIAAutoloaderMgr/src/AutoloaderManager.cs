// AutoloaderManager (used by 171's splash login). It runs the Autoloader (Autoloader.exe beside the application) for
// the logged-in user and maps its exit code to an action.
using System;
using ZALDETIA.AutoloaderLib;

namespace ZALDETIA.AutoloaderMgr
{
    public partial class AutoloaderManager
    {
        /// <summary>
        /// Runs the Autoloader from rootDirectory and waits for it. The Autoloader reads its server from its own
        /// configuration; the server and session arguments are the caller's view of the same settings.
        /// complete is false only when the Autoloader could not be run at all.
        /// </summary>
        public static AutoloaderAction CheckForUpdates(ZALDETIA.CommonLibrary.IASIProgressCallback2 callback, string rootDirectory, string sessionID,
            string remoteServer, string autoloaderService, string secureService, Guid userID, bool allowBackgroundAutoloader,
            string applicationName, bool skipAutoloaderUpdate, bool showUI, out bool complete, out bool customDb,
            WeltaRia.WebCommon.SessionCookie sessionCookie, string userName, string password)
        {
            complete = false;
            customDb = false;
            if (skipAutoloaderUpdate && (!showUI || SkipAutoloaderDialog.RunSkipAutoloaderDialog(true)))
            {
                complete = true;
                return AutoloaderAction.SkipAll;
            }

            FENMEROLaunchProcessParams param = new FENMEROLaunchProcessParams();
            param.TargetApp = FENMEROProcess.Application.Autoloader;
            param.LocationOfExecutable = rootDirectory;
            param.WorkingDirectory = rootDirectory;
            param.UserName = userName;
            param.Password = password;
            param.IncludeProcessInResults = true;
            // the application is already running: the Autoloader starts nothing after its run
            param.AdditionalParamaters.Add("NONE");
            if (!showUI)
                param.AdditionalParamaters.Add("silentmode");

            int exitCode;
            try
            {
                FENMEROLaunchProcessResult result = FENMEROProcess.Launch(param);
                if (result.Process == null)
                    return AutoloaderAction.SkipAll;
                using (result.Process)
                {
                    result.Process.WaitForExit();
                    exitCode = result.Process.ExitCode;
                }
            }
            catch (Exception)
            {
                return AutoloaderAction.SkipAll;
            }

            complete = true;
            switch (exitCode)
            {
                case 0: // updates applied: the login goes on and synchronizes the local data
                case 5: // no updates available
                case 6: // postponed or cancelled by the user
                    return AutoloaderAction.SkipAll;
                case 2: // the updater replaces the Autoloader's own files: the application must restart
                    return AutoloaderAction.ForceBreak;
                default:
                    return AutoloaderAction.ErrorCompleting;
            }
        }
    }
}
