// ErrorLogging, used by the main program and the client to log an error they don't show
// (ErrorLogging.WriteToErrorLog(exception)). The error report that the error dialog shows, appended to error.log in the
// application's folder.
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace ZALDETIA.Errorhandler
{
	public static class ErrorLogging
	{
		public static void WriteToErrorLog(Exception error)
		{
			ErrorInformation oInformation = new ErrorInformation(new ErrorConfig(), null, Application.StartupPath);
			oInformation.Initialize(error, Assembly.GetEntryAssembly());
			File.AppendAllText(Path.Combine(Application.StartupPath, "error.log"), DateTime.Now.ToString("s") + " UserID: " + ErrorHandler.UserID +
				Environment.NewLine + oInformation.GetSerialization() + Environment.NewLine);
		}
	}
}
