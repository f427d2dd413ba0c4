using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using System.Collections.Generic;
using ZALDETIA.AutoloaderLib.Credentials;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Wrapper for launching a known application and handing it the credentials from the params.
	/// 
	/// If the application's version supports IPC, the credentials are passed through a named pipe server,
	/// otherwise they are passed as the first two command line params.
	/// </summary>
	public static class FENMEROProcess
	{
		/// <summary>
		/// Members after NotSet are numbered from 1 in declared order. NotSet means no fallback in
		/// Launch and has no exe name.
		/// </summary>
		public enum Application : int
		{
			NotSet = 0,
			AutoloaderUpdater,
			Autoloader,
			Centerpoint,
			CalnoVio,
			PKEditor,
			BomGenerator,
			PKTestHarness,
			CreateLocalDatabase
		}

		/// <summary>
		/// Minimum file major versions that support IPC.
		/// </summary>
		private const int MinimumIPCVersion = 3033;
		/// <summary>
		/// CreateLocalDatabase and PKTestHarness are checked against this higher file major version
		/// instead of MinimumIPCVersion.
		/// </summary>
		private const int MinimumIPCVersionPKTools = 3042;


		/// <summary>
		/// Will attempt to run the process with the credentials listed, if defined in the param object.
		/// This will attempt first with IPC.
		/// </summary>
		public static FENMEROLaunchProcessResult Launch(FENMEROLaunchProcessParams param)
		{
			// GetApplicationExeName throws for NotSet, so TargetApp must be set before calling.
			String filePathToLaunch = GetFileToLaunch(param.LocationOfExecutable, param.TargetApp);
			if (File.Exists(filePathToLaunch))
			{
				IPCStatus ipcStatus = CheckIPC(filePathToLaunch, param.TargetApp);
				String arguments = BuildLaunchParams(param, ipcStatus);

				ProcessStartInfo psi = new ProcessStartInfo();
				psi.FileName = filePathToLaunch;
				psi.Arguments = arguments;

				if (!String.IsNullOrEmpty(param.WorkingDirectory))
				{
					psi.WorkingDirectory = param.WorkingDirectory;
				}

				Process process = null;
				if (ipcStatus == IPCStatus.True)
				{
					string IPCServerID = NamedPipesCredentialsExchangeServer.GetNewServerID();
					// The server ID goes after the built arguments, which begin with the "NA NA"
					// placeholders.
					psi.Arguments += " " + NamedPipesCredentialsExchangeServer.CommandLineParamName + IPCServerID.ToString();
					// Blocks for up to about 30 seconds while the pipe server runs.
					process = RunWithIPCServer(psi, param, IPCServerID);
				}
				else
				{
					process = Process.Start(psi);
				}
				
				// When the caller does not want the process, it is disposed here and the result
				// carries null.
				if (!param.IncludeProcessInResults && process != null)
				{
					process.Dispose();
					process = null;
				}
				
				// Success only means a start was attempted on an existing file. process can still
				// be null.
				return new FENMEROLaunchProcessResult(FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.Success, process);
			}
			else
			{
				// Try the Secondary if defined.
				if (param.SecondaryApp != Application.NotSet)
				{
					// param is changed in place, so after a fallback the caller sees the secondary
					// as TargetApp and SecondaryApp as NotSet.
					param.TargetApp = param.SecondaryApp;
					param.SecondaryApp = Application.NotSet;  // Prevent infinite recursion
					return Launch(param);
				}
				// Else, send back a not found message.
				return new FENMEROLaunchProcessResult(FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.FileNotFound, null);
			}
		}

		public static string GetApplicationExeName(Application app)
		{
			switch (app)
			{
				// NotSet and any value not listed below throw.
				default:
					{
						throw new Exception("Unhandled application " + app.ToString());
					}
				case Application.AutoloaderUpdater:
					{
						return "AutoloaderUpdater.exe";
					}
				case Application.Centerpoint:
					{
						return "ParadigmPlus.exe";
					}
				case Application.CalnoVio:
					{
						return "Calnovio.exe";
					}
				case Application.PKEditor:
					{
						return "ZalnoTix.exe";
					}
				case Application.Autoloader:
					{
						return "Autoloader.exe";
					}
				case Application.BomGenerator:
					{
						return "BOM Generator.exe";
					}
				case Application.PKTestHarness:
					{
						return "PKTestHarness.exe";
					}
				case Application.CreateLocalDatabase:
					{
						return "CreateLocalDatabase.exe";
					}
			}

		}



		/// <summary>
		/// The server starts before the process so the pipe exists when the child connects. Polls
		/// every 100 ms, 300 times at most (30000 ms). On timeout the server is aborted, abort
		/// errors are ignored, and the process is still returned.
		/// </summary>
		private static Process RunWithIPCServer(ProcessStartInfo psi, FENMEROLaunchProcessParams param, string serverID)
		{
			NamedPipesCredentialsExchangeServer ipcHandler = new NamedPipesCredentialsExchangeServer();
			ipcHandler.StartServer(new UserInfoServer(param.UserName, param.Password, serverID));

			Process process = Process.Start(psi);

			// No need to wait forever.
			int milliSecondsTimedOut = 0;
			while (ipcHandler.IsRunning)
			{
				if (milliSecondsTimedOut >= 30000)
				{
					// Abort ?
					try
					{
						ipcHandler.Abort();
					}
					catch { }
					break;
				}

				Thread.Sleep(100);
				milliSecondsTimedOut += 100;
			}

			return process;
		}


		/// <summary>
		/// Any exception reading version info gives Error, which BuildLaunchParams treats like
		/// False.
		/// </summary>
		private static IPCStatus CheckIPC(String file, Application app)
		{
			try
			{
				// Another unnecessary hack.
				if (app == Application.CreateLocalDatabase || app == Application.PKTestHarness)
				{
					if (FileVersionInfo.GetVersionInfo(file).FileMajorPart >= MinimumIPCVersionPKTools)
					{
						return IPCStatus.True;
					}

					return IPCStatus.False;
				}
				else
				{
					if (FileVersionInfo.GetVersionInfo(file).FileMajorPart >= MinimumIPCVersion)
					{
						return IPCStatus.True;
					}

					return IPCStatus.False;
				}
			}
			catch
			{
				return IPCStatus.Error;
			}
		}

		/// <summary>
		/// The listed apps read user name and password from the first two arguments. With IPC, "NA
		/// NA" keeps those positions filled while the real credentials go through the pipe.
		/// </summary>
		private static String BuildLaunchParams(FENMEROLaunchProcessParams param, IPCStatus ipcStatus)
		{
			StringBuilder launchParams = new StringBuilder();

			/*
			 * This is a bit of a hack, but we know which apps inherently take a user name and password... and
			 * older versions take it as the first 2 params, but we have the new apps running off its own function (string[] Args)
			 * so I have to fake it for them to know that using IPC.
			 * */
			switch (param.TargetApp)
			{
				case Application.Autoloader:
				case Application.AutoloaderUpdater:
				case Application.BomGenerator:
				case Application.Centerpoint:
				case Application.CreateLocalDatabase:
				case Application.CalnoVio:
				case Application.PKEditor:
				case Application.PKTestHarness:
					{
						switch (ipcStatus)
						{
							case IPCStatus.True:
								{
									launchParams.Append("NA NA ");
									break;
								}
							case IPCStatus.False:
							case IPCStatus.Error:
								{
									launchParams.Append(param.UserName);
									launchParams.Append(" ");
									launchParams.Append(param.Password);
									launchParams.Append(" ");
									break;
								}
							default:
								{
									break;
								}
						}
						break;
					}
			}

			// AdditionalParamaters must not be null. The constructor sets an empty list.
			foreach (String paramater in param.AdditionalParamaters)
			{
				launchParams.Append(paramater);
				launchParams.Append(" ");
			}

			return launchParams.ToString();
		}

		private static string GetFileToLaunch(string filePath, FENMEROProcess.Application app)
		{
			// As a full path: a folder that ends in a backslash (the updater's) would leave one before the name, and Mono
			// would then look for the program's libraries in the folder above it.
			return Path.GetFullPath(Path.Combine(filePath, GetApplicationExeName(app)));
		}
	}

	public class FENMEROLaunchProcessResult
	{
		public enum FENMEROLaunchProcessResults : int
		{
			Success = 0,
			FileNotFound = 1,
			ProcessNotFound = FileNotFound,
		}

		public FENMEROLaunchProcessResult(FENMEROLaunchProcessResult.FENMEROLaunchProcessResults result, Process process)
		{
			this.Result = result;
			this.Process = process;
		}

		/// <summary>
		/// Launched process
		/// </summary>
		public Process Process { get; private set; }

		public FENMEROLaunchProcessResult.FENMEROLaunchProcessResults Result { get; set; }
	}

	public class FENMEROLaunchProcessParams
	{
		/// <summary>
		/// Default constructor.
		/// </summary>
		public FENMEROLaunchProcessParams()
		{
			AdditionalParamaters = new List<String>();
		}

		public String UserName { get; set; }
		public String Password { get; set; }

		/// <summary>
		/// Location of the executable to run.
		/// </summary>
		public String LocationOfExecutable { get; set; }

		/// <summary>
		/// Working Directory to be used, this may be set to a different spot that the location of the Exe.
		/// If not defined, the default from the processes context will be used.
		/// </summary>
		public String WorkingDirectory { get; set; }

		public List<String> AdditionalParamaters { get; set; }

		/// <summary>
		/// Enumeration of well known applications to be able to find the executable on the
		/// filesystem.
		/// </summary>
		public FENMEROProcess.Application TargetApp { get; set; }

		/// <summary>
		/// In the event the TargetApp isn't found on the filesystem, will try to use this app.
		/// For example, older versions of Centerpoint won't have AutoloaderUpdater.exe on the filesystem.
		/// </summary>
		public FENMEROProcess.Application SecondaryApp { get; set; }

		/// <summary>
		/// When false, Launch disposes the started process and Result.Process is null.
		/// </summary>
		public Boolean IncludeProcessInResults { get; set; }
	}
}
