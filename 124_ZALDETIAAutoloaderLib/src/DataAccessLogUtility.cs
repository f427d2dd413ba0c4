using System;
using System.Text;
using System.IO;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// A class which provides a common location for routing critical messages to
	/// Can be used to facilitate an audit trail for business critical applications.
	/// </summary>
	public class DataAccessLogUtility
	{
		private string sAppPath;
		private string sFullLogFilePath;
		/// <summary>
		/// Serialises PostMessage calls on this instance so lines are not interleaved; other
		/// instances writing the same file do not share this lock.
		/// </summary>
		private object m_oLocker = new object();
	
		/// <summary>
		/// Initializes the DataAccessLogUtility object
		/// </summary>
		/// <param name="appPath">The application path</param>
		public DataAccessLogUtility(string appPath)
		{
			string sLogFile = "";

			// The file name is appended directly, so the path needs exactly one trailing
			// backslash: "C:\App" becomes "C:\App\autoloaderDA.log".
			if (appPath.EndsWith(@"\"))
			{
				sAppPath = appPath;
			}
			else
			{
				sAppPath = appPath + @"\";
			}
			sLogFile = "autoloaderDA.log";

			sFullLogFilePath = sAppPath + sLogFile;

			// check log file time and age and backup if old
			this.CheckLogFileAge();
		}

		/// <summary>
		/// Rotates the log once it is at least seven days old, keeping only one .bak. Any failure
		/// is swallowed and the current log stays in use.
		/// </summary>
		private void CheckLogFileAge()
		{
			// check to see if log file is too old
			if(File.Exists(this.sFullLogFilePath))
			{
				try
				{
					FileInfo fiLogFile = new FileInfo(this.sFullLogFilePath);
					DateTime dtCreateTime = fiLogFile.CreationTime;

					// Compared with midnight today. A log created on the 1st at 15:00 reaches the
					// 8th at 15:00, which is not before the 8th at 00:00, so it first rotates on
					// the 9th.
					if(dtCreateTime.AddDays(Convert.ToDouble(7)) <= DateTime.Today)
					{
						// Written before the move, so this note ends up as the last line of the
						// backup.
						this.PostMessage("Backing up log file. Log file creation date is " + 
							dtCreateTime.ToString() + ". Log limit days is " + "7");

						// back up the old log file and make a new one
						FileInfo fiOriginalFile = new FileInfo(sFullLogFilePath);

						string sBackupFileName = this.sFullLogFilePath.Replace(".log", ".bak");
						// delete the old one if it exists first!
						if(File.Exists(sBackupFileName))
						{
							// MoveTo throws when the destination exists, so the previous backup is
							// removed first.
							FileInfo fiOlderBackup = new FileInfo(sBackupFileName);
							fiOlderBackup.Delete();
						}

						// move the backup to the new location
						fiOriginalFile.MoveTo(sBackupFileName);					
					}
				}
				catch
				{
					// just ignore any exceptions coming from the attempt to check file age and backup.
				}
			}
		}

		/// <summary>
		/// Registers a message and updates the message window if open
		/// </summary>
		/// <param name="errorDescription">The error description</param>
		public void PostMessage(string errorDescription)
		{
			this.PostMessage(errorDescription, string.Empty, string.Empty);
		}

		/// <summary>
		/// Registers a message and updates the message window if open
		/// </summary>
		/// <param name="errorDescription">The error description</param>
		/// <param name="errorSource">The error source</param>
		public void PostMessage(string errorDescription, string errorSource)
		{
			this.PostMessage(errorDescription, errorSource, string.Empty);
		}

		/// <summary>
		/// Registers a message and updates the message window if open
		/// </summary>
		/// <param name="errorDescription">The error description</param>
		/// <param name="errorSource">The error source</param>
		/// <param name="stackTrace">The error stack trace</param>
		public void PostMessage(string errorDescription, string errorSource, string stackTrace)
		{
			lock(m_oLocker)
			{
                // Null arguments behave like empty ones and add no parenthesised part.
                errorDescription = errorDescription ?? string.Empty;
                errorSource      = errorSource ?? string.Empty;
                stackTrace       = stackTrace ?? string.Empty;

                // build the message
                StringBuilder errorMessage = new StringBuilder();
				string sTimeStamp = "[" + DateTime.Now.ToString() + "] ";
				errorMessage.Append(sTimeStamp);
				errorMessage.Append(errorDescription);
                // Example: "[ts] Failed (Loader trace)". With only a stack trace the result is
                // "[ts] Failed ( trace)".
                if (!string.IsNullOrEmpty(errorSource) || !string.IsNullOrEmpty(stackTrace))
				{	
					errorMessage.Append(" (");
					errorMessage.Append(errorSource);
                    if (!string.IsNullOrEmpty(stackTrace))
					{
						errorMessage.Append(" " + stackTrace);
					}
					errorMessage.Append(")");
				}

				// Create a new file if nessesarry
				if(!File.Exists(this.sFullLogFilePath))
				{
					using(File.Create(this.sFullLogFilePath))
					{
						// Auto dispose
					}
					// Set explicitly because the age check depends on it. A file recreated under a
					// just-moved name can otherwise keep the old file's creation time.
					File.SetCreationTime(this.sFullLogFilePath, DateTime.Now);
				}

				// write the message
				using (StreamWriter outputFile = new StreamWriter(this.sFullLogFilePath, File.Exists(this.sFullLogFilePath)))
				{
					outputFile.WriteLine(errorMessage.ToString());				
				}
			}
		}
	}
}
