using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace ZALDETIA.AutoloaderLib
{
	public class AutoloaderUpdaterLib
	{
		/// <summary>
		/// Only the first inner exception is included. Deeper ones are dropped.
		/// </summary>
		public static string GetExceptionErrorMessage(Exception e)
		{
			String ErrorMessage = e.Message + "\n"
										  + e.StackTrace + "\n\n";
			if (e.InnerException != null)
			{
				ErrorMessage = ErrorMessage + "Inner Exception: " + e.InnerException.Message + "\n" + e.InnerException.StackTrace;
			}
			return ErrorMessage;
		}

		/// <summary>
		/// Returns a list of processes found based on the processName and the list of paths to check exist in the main module.
		/// </summary>
		public static List<Process> GetProcessesByNameAndDirectory(string processName, Process[] processes, List<String> pathsToCheck)
		{
			List<Process> ret = new List<Process>();
			foreach (Process p in processes)
			{
				// ProcessName throws when the process has exited since the list was taken: it is skipped.
				string name = null;
				try { name = p.ProcessName; } catch (InvalidOperationException) { }
				if (String.Equals(name, processName, System.StringComparison.OrdinalIgnoreCase))
				{
					string origin = null;
					try
					{
						// MainModule throws for processes this one cannot inspect. Those are
						// skipped rather than failing the search.
						origin = p.MainModule.FileName;
					}
					catch { }

					if (origin != null)
					{
						string originDirectory = Path.GetDirectoryName(origin);
						foreach (String pathToCompare in pathsToCheck)
						{
							// Exact folder match ignoring case. Subfolders do not match, and
							// entries need no trailing separator because GetDirectoryName returns
							// none.
							if (String.Equals(pathToCompare, originDirectory, System.StringComparison.OrdinalIgnoreCase))
							{
								ret.Add(p);
								break;
							}
						}
					}
				}
			}

			return ret;
		}
	}


}
