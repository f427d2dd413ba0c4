/*
 * Starts the autoloader service in process and checks the command it launches. The configured
 * loader is a shell script that records its working directory and arguments in args.txt. The
 * settings file is written beside the service assembly, where OnStart reads it. OnStart, Autoload
 * and OnStop are called by reflection, and the m_oConfig field is read to check the parsed
 * settings.
 */
using System;
using System.IO;
using System.Reflection;
using System.Threading;
using AutoloaderWindowsService;
using Xunit;

namespace Suite.Tests
{
    public class AutoloaderWindowsServiceTests
    {
        private static readonly BindingFlags Any = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;

        [Fact]
        public void StartedServiceLaunchesTheAutoloaderWithItsSettings()
        {
            string sDir = Path.Combine(Path.GetTempPath(), "svc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sDir);
            string sArgsFile = Path.Combine(sDir, "args.txt"), sLoader = Path.Combine(sDir, "loader.sh");
            // The script writes PWD and all its arguments, separated by '|', so one line shows
            // both where and how it was started.
            File.WriteAllText(sLoader, "#!/bin/sh\necho \"$PWD|$*\" > " + sArgsFile + "\n");
            System.Diagnostics.Process.Start("chmod", "+x " + sLoader).WaitForExit();
            // CONFIGFILENAME's backslashes become forward slashes so the path works on Unix. It is
            // appended to the folder directly, without Path.Combine.
            string sConfig = Path.GetDirectoryName(typeof(AutoloaderServiceConfig).Assembly.Location) + AutoloaderServiceConfig.CONFIGFILENAME.Replace('\\', '/');
            AutoloaderServiceConfig.WriteFile(sConfig, sLoader, "dealer", "s3cret", new TimeSpan(2, 30, 0));
            var oService = new AutoloaderWindowsService.AutoloaderWindowsService();
            try
            {
                // The service host calls OnStart, which reads the settings beside the service and
                // begins waiting for the time to run; Autoload is what it does when that comes.
                typeof(AutoloaderWindowsService.AutoloaderWindowsService).GetMethod("OnStart", Any).Invoke(oService, new object[] { new string[0] });
                var oConfig = (AutoloaderServiceConfig)typeof(AutoloaderWindowsService.AutoloaderWindowsService).GetField("m_oConfig", Any).GetValue(oService);
                Assert.Equal("s3cret", oConfig.Password);
                Assert.Equal(new TimeSpan(2, 30, 0), oConfig.TimeToRun);
                typeof(AutoloaderWindowsService.AutoloaderWindowsService).GetMethod("Autoload", Any).Invoke(oService, null);
                // This polls up to 50 times at 100 ms, about five seconds, for the script to
                // create the file. The extra 200 ms gives echo time to finish writing.
                for (int i = 0; i < 50 && !File.Exists(sArgsFile); i++) Thread.Sleep(100);
                Thread.Sleep(200);
                // The process is expected to start in the loader's own folder with the user name,
                // the password, AutoloaderService, 1 and --scheduledtask as arguments.
                Assert.Equal(sDir + "|dealer s3cret AutoloaderService 1 --scheduledtask", File.ReadAllText(sArgsFile).Trim());
                // OnStop runs only when the asserts pass, but the finally block removes the
                // settings file and folder either way.
                typeof(AutoloaderWindowsService.AutoloaderWindowsService).GetMethod("OnStop", Any).Invoke(oService, null);
            }
            finally { File.Delete(sConfig); Directory.Delete(sDir, true); }
        }
    }
}
