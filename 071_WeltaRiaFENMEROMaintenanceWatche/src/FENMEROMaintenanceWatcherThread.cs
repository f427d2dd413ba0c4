/*
 * Runs a background thread that hosts a .NET Remoting TCP server on a port picked by the operating
 * system and exposes AutoloaderWarningAlert under the name "AlertWatcher". It advertises that port
 * by creating an empty file named after the port number in the configured ports directory. An
 * alert arriving through the static AlertRecieved event launches an external alert program with a
 * shutdown-time message and sets the kill flag. That flag ends the thread's polling loop, which
 * then deletes the port file and unregisters the channel. Stop expects Start to have run first,
 * because it joins m_oThread directly.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Collections;
using System.Threading;

using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Security.Policy;
using System.Runtime.Serialization.Formatters;
using AutoloaderRemoting;
using ZALDETIA.ApplicationConfiguration;
using WeltaRia.Log;


namespace WeltaRia.FENMEROMaintenanceWatcher
{
    public class FENMEROMaintenanceWatcherThread
    {
        private const string ALERT_EXE_FILENAME = "FENMEROImportantAlert.exe";
        /// <summary>
        /// Shared across instances, so only the first instance constructed subscribes its handler
        /// to the static AlertRecieved event.
        /// </summary>
        private static bool m_bAlertCallBackSet = false;
        private clsApplicationConfiguration m_oAppConfig;
        private Thread m_oThread;
        /// <summary>
        /// Polled every three seconds by the server loop, and set by Stop, Abort and the alert
        /// handler.
        /// </summary>
        private bool m_bKill;
        private LogUtility m_oLogger;
        /// <summary>
        /// Stays 0 until the server thread has created its channel, which lets Dispose skip
        /// removing the port file.
        /// </summary>
        private int m_iPort;

        public FENMEROMaintenanceWatcherThread(clsApplicationConfiguration InitialConfig)
        {
            m_oAppConfig = InitialConfig;
            m_oLogger = new LogUtility(InitialConfig.TerminalServerDatabaseDirectory, "MWT.log");

            if (!m_bAlertCallBackSet)
            {
                AutoloaderWarningAlert.AlertRecieved += new AutoloaderWarningAlert.OnAlertRecieved(AutoloaderWarningAlert_AlertRecieved);
                m_bAlertCallBackSet = true;
            }

            if (!Directory.Exists(m_oAppConfig.PortsFilesDirectory))
            {
                WriteMessage("Creating ports directory...");
                Directory.CreateDirectory(m_oAppConfig.PortsFilesDirectory);
            }
        }

        public void Start()
        {
            WriteMessage("Starting Thread");
            // Allows one thread per instance. Only Abort clears m_oThread, so a Start after Stop
            // is refused.
            if (m_oThread != null)
            {
                WriteMessage("Thread already in progress.  Thread start aborted.");
                return;
            }

            m_bKill = false;
            m_oThread = new Thread(new ThreadStart(ThreadedServerExecute));
            m_oThread.Start();
        }

        public void Stop()
        {
            WriteMessage("Stopping Thread");
            m_bKill = true;
            m_oThread.Join();
        }

        public void Abort()
        {
            WriteMessage("Aborting Thread");
            m_bKill = true;
            if (m_oThread != null)
            {
                WriteMessage("Performing abort on thread");
                try
                {
                    m_oThread.Abort();
                }
                catch
                {
                    //ignore
                }
                // Clearing the reference lets a later Start create a new thread.
                m_oThread = null;
                WriteMessage("Thread Aborted");
            }
        }

        public void Dispose()
        {
            if (m_iPort != 0)
            {
                UnannounceServer(m_iPort);
            }
        }


        public void AutoloaderWarningAlert_AlertRecieved(DateTime ShutdownTime)
        {
            WriteMessage("Alert recieved: " + ShutdownTime.ToString());
            // The leading zero of the hour is trimmed, so a time formatted as "09:30 AM" appears
            // as "9:30 AM".
            ProcessStartInfo oInfo = new ProcessStartInfo(ALERT_EXE_FILENAME, "\"" + "Your " + m_oAppConfig.ApplicationName + " session will be terminated at approximately " + ShutdownTime.ToString("hh:mm tt").TrimStart(new char[] { '0' }) + " in the time zone of the system on which it resides for important system updates.  Please immediately save any open quotes and close the program.");
            Process oProcess = new Process();
            oProcess.StartInfo = oInfo;
            oProcess.Start();
            WriteMessage("Alert process executed.  Attempting to shut down thread...");
            m_bKill = true;
        }

        private void ThreadedServerExecute()
        {
            TcpChannel oChannel;

            BinaryServerFormatterSinkProvider oServerSinkProvider = new BinaryServerFormatterSinkProvider();
            // Low filtering limits remote deserialization to the basic types that remoting
            // functionality needs.
            oServerSinkProvider.TypeFilterLevel = TypeFilterLevel.Low;

            BinaryClientFormatterSinkProvider oClientSinkProvider = new BinaryClientFormatterSinkProvider();

            Hashtable oProperties = new Hashtable();
            // Port 0 asks the system for any free port. The port actually bound is read back from
            // the channel URI.
            oProperties["port"] = 0;
            oProperties["name"] = string.Empty;

            oChannel = new TcpChannel(oProperties, oClientSinkProvider, oServerSinkProvider);

            int iPort = GetPortNumberFromChannelData((ChannelDataStore)oChannel.ChannelData);
            m_iPort = iPort;

            WriteMessage("Attempting to launch server on port " + iPort.ToString());
            ChannelServices.RegisterChannel(oChannel, false);
            // SingleCall creates a new AutoloaderWarningAlert for each call, so alerts reach this
            // class through the static event rather than through a shared instance.
            RemotingConfiguration.RegisterWellKnownServiceType(typeof(AutoloaderWarningAlert), "AlertWatcher", WellKnownObjectMode.SingleCall);

            WriteMessage("Server launched.");

            AnnounceServer(iPort);

            while (!m_bKill)
            {
                Thread.Sleep(3000);
            }
            // The port file is removed before the channel closes.
            UnannounceServer(iPort);

            ChannelServices.UnregisterChannel(oChannel);

            WriteMessage("Thread stopped");
        }

        private void AnnounceServer(int iPort)
        {
            // The path is built by plain concatenation, so PortsFilesDirectory must end with a
            // separator. For example, "C:\Ports\" and port 5123 give "C:\Ports\5123".
            File.WriteAllText(m_oAppConfig.PortsFilesDirectory + iPort.ToString(), "");
        }

        private void UnannounceServer(int iPort)
        {
            if (File.Exists(m_oAppConfig.PortsFilesDirectory + iPort.ToString()))
            {

                File.Delete(m_oAppConfig.PortsFilesDirectory + iPort.ToString());
            }
        }

        private int GetPortNumberFromChannelData(ChannelDataStore ChannelData)
        {
            int iPort = 0;
            String strURL = ((ChannelDataStore)ChannelData).ChannelUris[0];

            WriteMessage("Remoting reports that URI is " + strURL);

            int.TryParse(strURL.Substring(strURL.LastIndexOf(':') + 1), out iPort);

            return iPort;
        }

        private void WriteMessage(string Message)
        {
            if (m_oLogger != null)
            {
                // Logging errors are swallowed so they never interrupt the server thread or the
                // caller.
                try
                {
                    m_oLogger.PostMessage("[MWT]" + Message);
                }
                catch { }
            }
        }
    }
}
