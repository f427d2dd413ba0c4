/*
 * Wraps a vendor definition together with the external vendor process launched for it and the
 * remote data access used to talk to that process. CreateProcess starts the executable with a
 * random port file name as one of its arguments. CreateDataAccess then builds the data access from
 * that same install location and port file name, so it must run after a successful launch.
 * Shutdown goes through the data access, or through KillProcess, which deletes the port file and
 * kills the process directly. Both static events report starts and stops for every instance.
 */
namespace WeltaRia
{
    using System;
    using System.Diagnostics;
    using System.Drawing;
    using System.IO;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.DealerVendor;

    /// <summary>A running vendor application and its remote data access.</summary>
    public class DealerVendorProcess
    {
        #region - Event Delegate Declarations -

        /// <summary>
        /// Static events, so one subscription sees starts and stops from every instance; each
        /// handler receives the instance involved.
        /// </summary>
        public static event ProcessStartedHandler ProcessStarted;
        public static event ProcessStoppedHandler ProcessStopped;

        #endregion

        #region - Public Static Constants -
        public const int REMOTING_CONNECTION_LOST_RETRY_COUNT = 3;

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region - Private Variables -

        private bool m_bIsValid;

        private Process m_pProcess;

        private string m_sErrorMessage;

        private string m_sPortFileLocation;

        private DealerVendorRemoteDataAccess m_oDealerVendorRemoteDataAccess;

        #endregion

        /// <summary>Public Constructor</summary>
        /// <param name="vendorDefinition"></param>
        public DealerVendorProcess(DealerVendorDefinition vendorDefinition)
        {
            // Most properties below read straight through this definition, so passing null makes
            // them throw a NullReferenceException on first use.
            VendorDefinition = vendorDefinition;
        }

        #region - Properties -

        public DealerVendorDefinition VendorDefinition
        {
            get;
            private set;
        }

        public int ID
        {
            get { return VendorDefinition.ID; }
        }

        public string Name
        {
            get { return VendorDefinition.Name; }
        }

        public string InstallLocation
        {
            get { return VendorDefinition.InstallLocation; }
        }

        public bool IsValid
        {
            get { return m_bIsValid; }
            set { m_bIsValid = value; }
        }

        public Process Process
        {
            get { return m_pProcess; }
            set { m_pProcess = value; }
        }

        public string UserName
        {
            get { return VendorDefinition.UserName; }
        }

        public string Password
        {
            get { return VendorDefinition.Password; }
        }

        public string ErrorMessage
        {
            get { return m_sErrorMessage; }
            set { m_sErrorMessage = value; }
        }

        public DealerVendorRemoteDataAccess DealerVendorRemoteDataAccess
        {
            get { return m_oDealerVendorRemoteDataAccess; }
            set { m_oDealerVendorRemoteDataAccess = value; }
        }

        public string PortFileLocation
        {
            get { return m_sPortFileLocation; }
            set { m_sPortFileLocation = value; }
        }

        public bool EnableCaching
        {
            get { return VendorDefinition.EnableCaching; }
        }

        public int CachePriority
        {
            get { return VendorDefinition.CachePriority; }
        }

        public DealerVendorStatus Status
        {
            get { return VendorDefinition.Status; }
        }

        public DealerVendorType Type
        {
            get { return VendorDefinition.Type; }
        }

        public Image Icon
        {
            get { return VendorDefinition.Icon; }
        }

        public byte[] IconComp
        {
            get { return VendorDefinition.IconComp; }
        }

        public bool IsRunning
        {
            get
            {
                // Counts as running only when the process exists and has not exited and the remote
                // data access exists and reports alive; any one failing check returns false.
                if (Process != null && !Process.HasExited && this.DealerVendorRemoteDataAccess != null
                    && this.DealerVendorRemoteDataAccess.IsAlive)
                {
                    return true;
                }
                return false;
            }
        }

        public bool InstallLocationExists
        {
            get { return VendorDefinition.InstallLocationExists; }
        }

        public bool HasLoginAndPath
        {
            get { return VendorDefinition.HasLoginAndPath; }
        }

        public bool Updating { get; set;  }

        public bool HasBackgroundProcesses
        {
            get
            {
                // Checking for a missing or dead connection first means the remote object is
                // queried only while it reports alive; otherwise the answer is simply false.
                if (m_oDealerVendorRemoteDataAccess == null || !m_oDealerVendorRemoteDataAccess.IsAlive)
                {
                    return false;
                }

                return m_oDealerVendorRemoteDataAccess.HasBackgroundProcesses;
            }
        }

        public bool LoginRemotely
        {
            get { return VendorDefinition.LoginRemotely; }
        }

        #endregion

        #region - Instance Methods -


        /// <summary>
        /// Does nothing when there is no process or it has already exited. Otherwise the port file
        /// is removed before the kill, listeners are told, and Process is cleared, so IsRunning
        /// becomes false and a second call is a no-op.
        /// </summary>
        public void KillProcess()
        {
            if (Process != null && !Process.HasExited)
            {
                DeletePortFile();
                Process.Kill();
                if (ProcessStopped != null)
                {
                    ProcessStopped(this);
                }
                Process = null;
            }
        }


        /// <summary>
        /// Returns false without launching when the user name or password is empty. Any launch
        /// result other than Success also returns false and leaves Process unchanged.
        /// </summary>
        public bool CreateProcess(bool RunAutoloader, bool SyncData, bool LocalMode)
        {
            bool bResult = false;
            //only create the process if there is a username and password.
            if (UserName.Length > 0 && Password.Length > 0)
            {
                FENMEROLaunchProcessParams p = new FENMEROLaunchProcessParams();

                p.LocationOfExecutable = InstallLocation;
                p.TargetApp = FENMEROProcess.Application.Centerpoint;
                p.UserName = UserName;
                p.Password = Password;
                p.WorkingDirectory = InstallLocation;
                p.IncludeProcessInResults = true;

                // A fresh random file name is made on every launch and stored before it is passed
                // to the process; CreateDataAccess and DeletePortFile read it back through
                // PortFileLocation.
                m_sPortFileLocation = Path.GetRandomFileName();
                string autoLoaderMode = RunAutoloader ? "RunAutoloader" : "SkipAutoloader";
                string syncMode = SyncData ? "NoSkip" : "SkipSync";
                // Local mode is only requested when the caller asks for it and the definition does
                // not log in remotely. For example, LocalMode true with LoginRemotely false gives
                // "LocalMode", while LoginRemotely true gives an empty string.
                string localMode = LocalMode && !LoginRemotely ? "LocalMode" : string.Empty;
                // The arguments are added in a fixed order, and the local mode slot is added even
                // when empty, so the list always has seven entries. For example, RunAutoloader
                // false and SyncData true give "SkipAutoloader" second and "NoSkip" fourth.
                p.AdditionalParamaters.Add("fakeparm");
                p.AdditionalParamaters.Add(autoLoaderMode);
                p.AdditionalParamaters.Add("VendorMode");
                p.AdditionalParamaters.Add(syncMode);
                p.AdditionalParamaters.Add(m_sPortFileLocation);
                p.AdditionalParamaters.Add("UseSplashUI");
                p.AdditionalParamaters.Add(localMode);

                FENMEROLaunchProcessResult processResult = FENMEROProcess.Launch(p);

                switch (processResult.Result)
                {
                    case FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.Success:
                        // The process is stored before ProcessStarted is raised, so handlers can
                        // already read Process from the instance.
                        m_pProcess = processResult.Process;
                        if (ProcessStarted != null)
                        {
                            ProcessStarted(this);
                        }
                        bResult = true;
                        break;
                    case FENMEROLaunchProcessResult.FENMEROLaunchProcessResults.LaunchProcessFailedAccessDenied:
                        bResult = false;
                        break;
                }
            }
            return bResult;
        }


        public void CreateDataAccess()
        {
            // Uses the current PortFileLocation, so calling this before CreateProcess, or after a
            // failed launch, passes whatever value the property already holds.
            m_oDealerVendorRemoteDataAccess = new DealerVendorRemoteDataAccess(InstallLocation, PortFileLocation, this);
        }

        public string GetWindowAndDoorConfiguratorImagesPath()
        {
            return VendorDefinition.GetWindowAndDoorConfiguratorImagesPath();
        }

        public override string ToString()
        {
            return VendorDefinition.ToString();
        }

        public bool ShutDownDataAccess()
        {
            return ShutDownDataAccess(false);
        }

        /// <summary>
        /// Listeners are told of the stop only when the remote shutdown reports success; a failed
        /// shutdown raises no event and returns false.
        /// </summary>
        public bool ShutDownDataAccess(bool waitForExit)
        {
            bool result = false;

            if (this.DealerVendorRemoteDataAccess != null)
            {
                result = this.DealerVendorRemoteDataAccess.ShutDown();

                if (result && waitForExit)
                {
                    // Waits up to 10000 ms (ten seconds) for the process to exit on its own, then
                    // kills it.
                    if (!Process.WaitForExit(10000))
                    {
                        Process.Kill();
                    }
                }

                if (result && ProcessStopped != null)
                {
                    ProcessStopped(this);
                }
            }

            return result;
        }

        #endregion

        #region - Private Methods -

        private void DeletePortFile()
        {
            // The port file is looked up inside the install directory by joining the two paths
            // with a backslash; nothing happens if no such file exists.
            if (File.Exists(InstallLocation + "\\" + PortFileLocation))
            {
                File.Delete(InstallLocation + "\\" + PortFileLocation);
            }
        }
        #endregion
    }
}
