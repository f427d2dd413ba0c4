using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace Suite.Tests
{
    public class RunningUpdateCheckTests
    {
        // An update lock written in the last two minutes beside SeldaVex.exe stops the program before its login: it
        // tells the user and its shutdown timer ends the process after ten seconds.
        [Fact]
        public void AFreshUpdateLockStopsTheProgramBeforeItsLogin()
        {
            string folder = Path.GetDirectoryName(typeof(RunningUpdateCheckTests).Assembly.Location);
            string exe = Path.Combine(folder, "SeldaVex.exe");
            string lockFile = Path.Combine(folder, "PM_Lock");
            File.WriteAllText(lockFile, string.Empty);
            try
            {
                var start = new ProcessStartInfo("mono", "\"" + exe + "\" user password") { UseShellExecute = false, WorkingDirectory = folder };
                using (Process program = Process.Start(start))
                {
                    bool ended = program.WaitForExit(40000);
                    if (!ended)
                        program.Kill();
                    Assert.True(ended);
                }
            }
            finally
            {
                File.Delete(lockFile);
            }
        }
    }
}
