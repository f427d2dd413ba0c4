/*
 * Runs the autoloader once at the configured time of day, then stops the service. OnStart loads
 * the configuration and only then starts a background thread. That thread waits until the next
 * occurrence of TimeToRun, starts the autoloader executable with quoted credentials and fixed
 * arguments, and calls Stop without waiting for that process.
 */
using System;
using System.ServiceProcess;
using System.Text;
using System.Diagnostics;
using System.Threading;
using System.ComponentModel;

namespace AutoloaderWindowsService
{
    public class AutoloaderWindowsService : ServiceBase
    {
        private AutoloaderServiceConfig m_oConfig;
        private DateTime m_oNextAutoload;
        private System.ComponentModel.IContainer components = null;

        public AutoloaderWindowsService()
        {
            InitializeComponent();
        }

        protected override void OnStart(string[] args)
        {
            m_oConfig = new AutoloaderServiceConfig();

            ThreadStart oStart = new ThreadStart(this.AutoloadLoop);
            Thread oThread = new Thread(oStart);
            // The waiting thread must not keep the process alive once the service is stopped.
            oThread.IsBackground = true;

            oThread.Start();
        }

        private void AutoloadLoop()
        {
            // Midnight today; adding TimeToRun gives today's run time.
            m_oNextAutoload = new DateTime(DateTime.Now.Year,DateTime.Now.Month,DateTime.Now.Day);
            m_oNextAutoload = m_oNextAutoload.Add(m_oConfig.TimeToRun);

            // Moves the run to tomorrow if it is less than a minute away or already past. With
            // TimeToRun 02:00, the check at 01:59:30 computes 7170 + 60 > 7200, so the run moves
            // to tomorrow; at 01:58 it computes 7140 < 7200, so the run stays today.
            if (DateTime.Now.TimeOfDay.TotalSeconds + 60 > m_oNextAutoload.TimeOfDay.TotalSeconds)
                m_oNextAutoload = m_oNextAutoload.AddDays(1);

            // Polls once a minute, so the launch can happen up to a minute after the target time.
            while (m_oNextAutoload > DateTime.Now)
                Thread.Sleep(60000);

            Autoload();
        }

        private void Autoload()
        {
            // Argument order is user name, password, then fixed tokens; each credential is quoted
            // separately so spaces or quotes cannot split it.
            string sArgs = QuoteArgument(m_oConfig.UserName) + " " + QuoteArgument(m_oConfig.Password) + " AutoloaderService 1 --scheduledtask";

            ProcessStartInfo oStart = new ProcessStartInfo(m_oConfig.AutoloaderPath, sArgs);

            oStart.UseShellExecute = false;
            // The path must contain a directory separator, otherwise LastIndexOfAny returns -1 and
            // Substring throws.
            oStart.WorkingDirectory = m_oConfig.AutoloaderPath.Substring(0, m_oConfig.AutoloaderPath.LastIndexOfAny(new char[] { '\\', '/' }));

            Process.Start(oStart);

            // The service stops after a single launch; it runs again only when the service is
            // restarted.
            Stop();
        }

        /// <summary>
        /// Quotes a value using the Windows command-line parsing rules. Backslashes before a quote
        /// are doubled and one more escapes the quote. Other backslashes stay as they are, and
        /// trailing backslashes are doubled before the closing quote. For example, a\"b becomes
        /// "a\\\"b", and an empty value becomes "" so it still takes its position.
        /// </summary>
        private static string QuoteArgument(string sValue)
        {
            if (string.IsNullOrEmpty(sValue))
                return "\"\"";

            StringBuilder sbArg = new StringBuilder("\"");
            int iSlashes = 0;

            foreach (char cChar in sValue)
            {
                if (cChar == '\\')
                {
                    iSlashes++;
                    continue;
                }

                if (cChar == '"')
                    sbArg.Append('\\', iSlashes * 2 + 1);
                else
                    sbArg.Append('\\', iSlashes);

                sbArg.Append(cChar);
                iSlashes = 0;
            }

            sbArg.Append('\\', iSlashes * 2);
            sbArg.Append('"');

            return sbArg.ToString();
        }

        protected override void OnStop()
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Sets the name the service control manager knows the service by.
        /// </summary>
        private void InitializeComponent()
        {
            this.ServiceName = "FENMERO Autoloader Service";
        }
    }
}
