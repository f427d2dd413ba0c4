using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CommonLibrary.TerminalServer;

namespace CenterpointMain
{
   /// <summary>
   /// The main program's start-up steps around the Autoloader and a terminal session that keeps its user database in
   /// the shared terminal services folder (UseSharedAppFolderForTerminalServices).
   /// </summary>
   internal static class TerminalServicesStartup
   {
      private const string MainDatabaseName = "centerpoint.sdf";
      private const string LogFileName = "TerminalServicesStartup.log";

      internal class TerminalServicesStartupParameters
      {
         public TerminalServicesStartupParameters(clsApplicationObject appObject)
         {
            AppObject = appObject;
         }

         public clsApplicationObject AppObject { get; }
      }

      /// <summary>
      /// Whether an Autoloader runs from this program's folder; runMode then names it (Service, TerminalServices or
      /// System Tray). Failures come back as "DiagnosticsError" with the cause inside, as the main program expects.
      /// </summary>
      internal static bool IsAutoloaderRunning(ref string runMode)
      {
         try
         {
            List<string> paths = new List<string> { Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName) };
            Process[] processes = Process.GetProcesses();
            if (AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("AutoloaderWindowsService", processes, paths).Count > 0)
               runMode = "Autoloader Service";
            else if (AutoloaderUpdaterLib.GetProcessesByNameAndDirectory("Autoloader", processes, paths).Count > 0)
               runMode = TerminalServer.IsTerminalSession() ? "TerminalServices Autoloader" : "System Tray Autoloader";
            else
               runMode = string.Empty;
         }
         catch (Exception ex)
         {
            throw new Exception("DiagnosticsError", ex);
         }
         return runMode.Length > 0;
      }

      /// <summary>
      /// In a terminal session on the shared folder, a main user database missing beside the program is copied down
      /// from the shared terminal services folder.
      /// </summary>
      internal static void HandleMissingMainCenterPointSDF(clsApplicationConfiguration config, bool skipLocalDataAccessInitialization, string appPath)
      {
         if (!skipLocalDataAccessInitialization || string.IsNullOrEmpty(config.TerminalServerDatabaseDirectory))
            return;
         string mainDatabase = Path.Combine(appPath, MainDatabaseName);
         string sharedDatabase = Path.Combine(config.TerminalServerDatabaseDirectory, MainDatabaseName);
         if (!File.Exists(mainDatabase) && File.Exists(sharedDatabase))
            File.Copy(sharedDatabase, mainDatabase);
      }

      /// <summary>
      /// Readies the shared terminal services folder before the local data access is created on it: the folder, and the
      /// user's main database copied from the program's folder when it has none yet. Each step and any failure go to the
      /// log file (GetLogFilePath); false when it failed.
      /// </summary>
      internal static bool DoTerminalServicesStartupProcessing(TerminalServicesStartupParameters parameters, string statusText, string caption)
      {
         clsApplicationConfiguration config = parameters.AppObject.AppConfig;
         string sharedFolder = config.TerminalServerDatabaseDirectory;
         try
         {
            Log(config, caption + ": " + statusText);
            Directory.CreateDirectory(sharedFolder);
            string sharedDatabase = Path.Combine(sharedFolder, MainDatabaseName);
            string mainDatabase = Path.Combine(parameters.AppObject.AppPath, MainDatabaseName);
            if (!File.Exists(sharedDatabase) && File.Exists(mainDatabase))
            {
               File.Copy(mainDatabase, sharedDatabase);
               Log(config, "Copied " + mainDatabase + " to " + sharedDatabase);
            }
            return true;
         }
         catch (Exception ex)
         {
            try { Log(config, ex.ToString()); } catch (Exception) { }
            return false;
         }
      }

      /// <summary>The start-up log: in the shared terminal services folder, else beside the program.</summary>
      internal static string GetLogFilePath(clsApplicationConfiguration config)
      {
         string folder = config.TerminalServerDatabaseDirectory;
         if (string.IsNullOrEmpty(folder) || !Directory.Exists(folder))
            folder = AppDomain.CurrentDomain.BaseDirectory;
         return Path.Combine(folder, LogFileName);
      }

      private static void Log(clsApplicationConfiguration config, string text)
      {
         File.AppendAllText(GetLogFilePath(config), DateTime.Now.ToString("s") + " " + text + Environment.NewLine);
      }
   }
}
