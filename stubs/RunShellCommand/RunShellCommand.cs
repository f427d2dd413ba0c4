// Stand-in for the outside RunShellCommand assembly (not served by NuGet), written from its callers in 060_FileUtilities.
using System;
using System.Diagnostics;

namespace RunShellCommand
{
    public class RunShellCommand
    {
        /// <summary>Runs Program with Arguments in WorkingDirectory, feeds Input to it, and returns what it printed.
        /// Throws when it has not ended after TimeoutMilliseconds.</summary>
        public string Run(string Program, string Arguments, string Input, string WorkingDirectory, int TimeoutMilliseconds)
        {
            var info = new ProcessStartInfo(Program, Arguments)
            {
                UseShellExecute = false, CreateNoWindow = true, WorkingDirectory = WorkingDirectory ?? "",
                RedirectStandardInput = true, RedirectStandardOutput = true, RedirectStandardError = true
            };
            using (var process = Process.Start(info))
            {
                var error = process.StandardError.ReadToEndAsync();
                var output = process.StandardOutput.ReadToEndAsync();
                if (!string.IsNullOrEmpty(Input)) process.StandardInput.Write(Input);
                process.StandardInput.Close();
                if (!process.WaitForExit(TimeoutMilliseconds))
                {
                    process.Kill();
                    throw new TimeoutException(Program + " did not end within " + TimeoutMilliseconds + " ms.");
                }
                return output.Result + error.Result;
            }
        }
    }
}
