/*
 * Runs vendor updates and logins on a thread-pool worker while a form lists each vendor with its
 * status. VendorLoginUpdateHelper keeps one shared form and queues WorkThreadVendorLoginUpdate,
 * which calls RunUpdate. LoadTable fills the list, then ProcessUpdates walks the rows, starting
 * each vendor's external process through UpdateFiles and polling until a data connection opens,
 * the user cancels or the try count runs out. The worker writes to controls directly. The cancel,
 * error and continue flags it shares with the UI thread decide the final DialogResult and whether
 * the form is disposed or left open to show errors.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using CenterpointUIResources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.GeneralUI;
using WeltaRia;

namespace ZALDETIA.CenterpointUI
{
    public class VendorLoginUpdate : Form
    {
        /// <summary>
        /// Matches SetCancelButtonEnabledProperty and SetOKButtonEnabledProperty, so the worker can
        /// marshal them to the UI thread through RunDelegateOnThreadedUI.
        /// </summary>
        public delegate void UpdateControlDelegateBool(bool Value);

        /// <summary>
        /// Matches the parameterless methods ending in ByDelegateOnly, so the worker can marshal
        /// them through RunDelegateOnThreadedUI.
        /// </summary>
        public delegate void NoParameterDelegate();

        #region Private Variables

        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = @"CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private bool m_bUICreated;
        private bool m_bCancel;
        /// <summary>
        /// Set by AbortWork under m_oLocker, so that OnClosing requests the abort only once.
        /// </summary>
        private bool m_bAborting;
        /// <summary>
        /// Set by every failed row; btnOK_Click turns it into DialogResult.No instead of OK.
        /// </summary>
        private bool m_bFoundError;
        private bool m_bRunning;
        /// <summary>
        /// Cleared by OnClosing, so TerminateByDelegateOnly does not close a form that is already
        /// closing.
        /// </summary>
        private bool m_bRequiresClose = true;
        /// <summary>
        /// Starts true and is cleared on every row error. While it stays true, the worker finishes
        /// and disposes the form without waiting for the user. Otherwise the form stays open so the
        /// errors can be viewed.
        /// </summary>
        private bool m_bContinueWithOutUserClick = true;
        /// <summary>
        /// Guards the flags that the worker and the UI thread both read. Monitor locks are
        /// reentrant, so AbortWork can set Cancel while OnClosing already holds this lock.
        /// </summary>
        private object m_oLocker = new object();
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Null means every vendor in the application object's list is processed; otherwise only
        /// this one is.
        /// </summary>
        private DealerVendorProcess m_oVendorToUpdate = null;
        private System.ComponentModel.IContainer components = null;
        private Panel panelBottom;
        private Panel panelMain;
        private Button btnView;
        private Button btnOK;
        private Button btnCancel;
        private ListView lvwVendors;
        private ColumnHeader columnHeader1;
        private ColumnHeader columnHeader2;
        private Button btnHide;
        #endregion

        /// <summary>
        /// Wires the help button to a fixed topic in the help file. It also keeps the application
        /// object and the optional single vendor for LoadTable.
        /// </summary>
        public VendorLoginUpdate(Icon icon, clsApplicationObject AppObject, DealerVendorProcess vendorToUpdate)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            Icon = icon;
            m_oAppObject = AppObject;
            m_oVendorToUpdate = vendorToUpdate;
            //Allow for direct assignment of spawned control values. Always handle the results as thread safe.
            CheckForIllegalCrossThreadCalls = false;
        }

        #region Public Variables/Interfaces

        public void InitializeByDelegateOnly()
        {

        }

        /// <summary>
        /// True from the Shown event until the user hides the form. When rows failed, the worker
        /// disposes the form only if this is false, so a hidden form is not left waiting for a
        /// click.
        /// </summary>
        public bool UICreated
        {
            get
            {
                lock (m_oLocker)
                {
                    return m_bUICreated;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_bUICreated = value;
                }
            }
        }

        /// <summary>
        /// Set by the worker around RunUpdate. The helper uses it to refuse a second run and to
        /// decide whether FinishUpdatesAndDispose must wait modally.
        /// </summary>
        public bool IsRunning
        {
            get
            {
                lock (m_oLocker)
                {
                    return m_bRunning;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_bRunning = value;
                }
            }
        }

        /// <summary>
        /// Set on the UI thread from the Cancel button or when the form closes, and polled by the
        /// worker's wait loops. Once set, it is never cleared for this instance.
        /// </summary>
        public bool Cancel
        {
            get
            {
                lock (m_oLocker)
                {
                    return m_bCancel;
                }
            }
            set
            {
                lock (m_oLocker)
                {
                    m_bCancel = value;
                }
            }
        }

        /// <summary>
        /// The worker calls this through UpdateControlDelegateBool to disable Cancel once the run
        /// has ended.
        /// </summary>
        public void SetCancelButtonEnabledProperty(bool enabled)
        {
            btnCancel.Enabled = enabled;
        }

        public void SetOKButtonEnabledProperty(bool enabled)
        {
            btnOK.Enabled = enabled;
        }

        /// <summary>
        /// Closes the form unless OnClosing has already run and cleared m_bRequiresClose.
        /// </summary>
        public void TerminateByDelegateOnly()
        {
            if (m_bRequiresClose)
            {
                Close();
            }
        }

        /// <summary>
        /// Stays true only while no row has failed.
        /// </summary>
        public bool ContinueWithOutUserClick
        {
            get
            {
                return m_bContinueWithOutUserClick;
            }
        }

        /// <summary>
        /// Gives Cancel if the user cancelled, else OK when no row failed, else No; a cancel takes
        /// priority over the error state. The worker runs this on the UI thread at the end. Setting
        /// DialogResult closes a modally shown form, which ends the ShowDialog wait in
        /// FinishUpdatesAndDispose.
        /// </summary>
        public void FinishByDelegateOnly()
        {
            if (Cancel)
            {
                DialogResult = DialogResult.Cancel;
            }
            else if (m_bContinueWithOutUserClick)
            {
                DialogResult = DialogResult.OK;
            }
            else
            {
                DialogResult = DialogResult.No;
            }
        }

        /// <summary>
        /// Runs on the worker thread and blocks it until every row is handled. The buttons are set
        /// directly, which relies on the cross-thread check turned off in the constructor. Hide is
        /// offered only for a modeless form, and View and OK stay off during the run. Afterwards
        /// only View and OK remain usable.
        /// </summary>
        public void RunUpdate()
        {
            btnHide.Enabled = !Modal;
            btnView.Enabled = false;
            btnOK.Enabled = false;
            LoadTable();
            ProcessUpdates();
            btnView.Enabled = true;
            btnCancel.Enabled = false;
            btnHide.Enabled = false;
            btnOK.Enabled = true;
        }

        #endregion
        #region Private Helper Methods

        /// <summary>
        /// Callers hold m_oLocker; the nested lock in the Cancel setter is taken again by the same
        /// thread.
        /// </summary>
        private void AbortWork()
        {
            m_bAborting = true;
            Cancel = true;
        }

        /// <summary>
        /// Marks each listed vendor as updating and not yet valid before any work starts.
        /// ProcessUpdates later sets IsValid from each row's result.
        /// </summary>
        private void LoadTable()
        {
            lvwVendors.BeginUpdate();
            lvwVendors.Items.Clear();
            ListViewItem oLVI = null;
            //if there is any vendor updates, load a vendor type, otherwise just the parameter
            if (m_oVendorToUpdate == null)
            {
                foreach (DealerVendorProcess dv in m_oAppObject.VendorProcessList)
                {
                    dv.IsValid = false;
                    dv.Updating = true;
                    oLVI = new ListViewItem(new string[] { dv.Name, "Waiting..." }, -1, SystemColors.WindowText, SystemColors.Window, new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0))));
                    oLVI.Tag = dv;
                    // Parameters rows go to the top so they are handled before vendors; other rows
                    // keep list order. Example: the list Vendor A, Parameters, Vendor B is shown
                    // as Parameters, Vendor A, Vendor B.
                    if(dv.Type == DealerVendorType.Parameters)
                    {
                        lvwVendors.Items.Insert(0, oLVI);
                    }
                    else
                    {
                        lvwVendors.Items.Add(oLVI);
                    }
                    
                }
            }
            else
            {
                m_oVendorToUpdate.IsValid = false;
                m_oVendorToUpdate.Updating = true;
                oLVI = new ListViewItem(new string[] { m_oVendorToUpdate.Name, "Waiting..." }, -1, SystemColors.WindowText, SystemColors.Window, new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0))));
                oLVI.Tag = m_oVendorToUpdate;
                lvwVendors.Items.Add(oLVI);
            }
            // Ends the batch and repaints, so the waiting list is visible before ProcessUpdates
            // starts.
            lvwVendors.EndUpdate();
            Refresh();
        }

        /// <summary>
        /// Handles rows in list order, and each row ends with Updating false and IsValid holding
        /// its success. Once Cancel is set, the remaining rows are skipped: they keep their Waiting
        /// text but are still marked as not updating and invalid. maxDealers caps how many vendors
        /// may keep their connection open for caching.
        /// </summary>
        private void ProcessUpdates()
        {
            bool bSuccess;
            int maxDealers = DealerVendorProcessList.MaxVendorCount();
            int currentDealersWithoutCaching = 0;
            foreach (ListViewItem oLVI in lvwVendors.Items)
            {
                bSuccess = false;
                DealerVendorProcess dv = (DealerVendorProcess) oLVI.Tag;
                if (Cancel == false)
                {
                    try
                    {
                        // Rows that are not of Vendor type have no external process and succeed at
                        // once.
                        if (dv.Type != DealerVendorType.Vendor)
                        {
                            dv.ErrorMessage = string.Empty;
                            bSuccess = true;
                            oLVI.SubItems[1].Text = "No updates needed";
                        }
                        else
                        {
                            // Without a login and path, the row fails with the settings hint below
                            // and no process is started.
                            if (dv.HasLoginAndPath)
                            {
                                //Attempt to see if the internet connection works and as a result allow us to do updates.
                                bool bNetworkConnect = m_oAppObject.NetworkIsAvailable;

                                //------------------
                                // Call the Autoloader Update program
                                //------------------
                                if (UpdateFiles(dv, oLVI, bNetworkConnect))
                                {
                                    // Offline, UpdateFiles has already run the local login, so the
                                    // row is done without syncing.
                                    if (bNetworkConnect == false)
                                    {
                                        oLVI.SubItems[1].Text = "Done";
                                        bSuccess = true;
                                    }
                                    else
                                    {
                                        dv.ErrorMessage = string.Empty;
                                        oLVI.SubItems[1].Text = "Syncing data...";
                                        //------------------
                                        // Call the Autoloader program
                                        //------------------
                                        if (dv.CreateProcess(false, true, false))
                                        {
                                            // Polls every 500 ms and stops on cancel or once
                                            // nTryCount passes 240. That is 241 sleeps, roughly
                                            // two minutes plus the time spent on connection
                                            // checks.
                                            int nTryCount = 0;
                                            while (RemoteControlConnectionWorks(dv) == false)
                                            {
                                                if (Cancel)
                                                {
                                                    break;
                                                }
                                                if (nTryCount > 240)
                                                {
                                                    break;
                                                }
                                                Thread.Sleep(500);
                                                nTryCount++;
                                            }
                                            // Cancel is checked before the timeout, so a cancel
                                            // that coincides with the timeout is reported as a
                                            // cancel.
                                            if (Cancel)
                                            {
                                                oLVI.SubItems[1].Text = "Error";
                                                oLVI.BackColor = Color.Red;
                                                dv.ErrorMessage = "User requested cancel";
                                                m_bFoundError = true;
                                                m_bContinueWithOutUserClick = false;
                                            }
                                            else if (nTryCount > 240)
                                            {
                                                oLVI.SubItems[1].Text = "Error";
                                                oLVI.BackColor = Color.Red;
                                                dv.ErrorMessage = "The system has timed out trying to update";
                                                m_bFoundError = true;
                                                m_bContinueWithOutUserClick = false;
                                            }
                                            else
                                            {
                                                bSuccess = true;
                                            }
                                            
                                            //--------------
                                            // Unless the process is already closed, call the Autoloader Quit function
                                            //--------------
                                            if (dv.Process.HasExited == false)
                                            {
                                                // Only a successful row with a data access object
                                                // may keep its process; any other process that is
                                                // still running is killed below.
                                                if (bSuccess == true && dv.DealerVendorRemoteDataAccess != null)
                                                {
                                                    //First figure out if we have enough max vendor count to use cache.
                                                    currentDealersWithoutCaching++;
                                                    // The counter counts every successful row that
                                                    // reaches here, whether it caches or not. Example
                                                    // with maxDealers 2: the first two such rows keep
                                                    // their connection if their vendor enables caching.
                                                    // From the third row on, ShutDownDataAccess is
                                                    // called.
                                                    if (dv.EnableCaching && maxDealers >= currentDealersWithoutCaching)
                                                    {
                                                        oLVI.SubItems[1].Text = "Done";
                                                        bSuccess = true;
                                                    }
                                                    else if (dv.ShutDownDataAccess(true))
                                                    {
                                                        oLVI.SubItems[1].Text = "Done";
                                                        bSuccess = true;
                                                    }
                                                    else
                                                    {
                                                        oLVI.SubItems[1].Text = "Error";
                                                        oLVI.BackColor = Color.Red;
                                                        dv.ErrorMessage = "The remote system is not responding";
                                                        m_bFoundError = true;
                                                        m_bContinueWithOutUserClick = false;
                                                        bSuccess = false;
                                                    }
                                                }
                                                else
                                                {
                                                    // A process still running after a failed connection
                                                    // wait is killed. A success without a data access
                                                    // object is turned into a not-responding error.
                                                    dv.KillProcess();
                                                    if (bSuccess == true)
                                                    {
                                                        oLVI.SubItems[1].Text = "Error";
                                                        oLVI.BackColor = Color.Red;
                                                        dv.ErrorMessage = "The remote system is not responding";
                                                        bSuccess = false;
                                                        m_bFoundError = true;
                                                        m_bContinueWithOutUserClick = false;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            oLVI.SubItems[1].Text = "Error";
                                            oLVI.BackColor = Color.Red;
                                            dv.ErrorMessage = "Unable to start the remote system";
                                            m_bFoundError = true;
                                            m_bContinueWithOutUserClick = false;
                                        }
                                    }
                                }
                            }
                            else
                            {
                                oLVI.SubItems[1].Text = "Error - missing required information";
                                oLVI.BackColor = Color.Red;
                                dv.ErrorMessage = "Invalid location or username/password specified. Correct this using Tools -> Vendors -> User Settings";
                                m_bFoundError = true;
                                m_bContinueWithOutUserClick = false;
                            }
                        }
                    }
                    catch (Exception oSrcException)
                    {
                        // Any exception fails the row and keeps the message, source and stack
                        // trace for the View button.
                        oLVI.SubItems[1].Text = "Error";
                        oLVI.BackColor = Color.Red;
                        dv.ErrorMessage = oSrcException.Message + Environment.NewLine + oSrcException.Source + Environment.NewLine + oSrcException.StackTrace + Environment.NewLine;
                        bSuccess = false;
                        m_bFoundError = true;
                        m_bContinueWithOutUserClick = false;
                    }
                }
                // Runs for skipped cancelled rows too, so no row is left marked as updating.
                dv.Updating = false;
                dv.IsValid = bSuccess;
            }
        }

        /// <summary>
        /// Starts the vendor process in update mode when online, or in local login mode when
        /// offline, and waits for it. It then checks for cancel, timeout, the 131072 exit code and
        /// a hung updater, in that order. Returns true only when no check failed; every failure
        /// sets the row to Error, sets both error flags and fills ErrorMessage. A process still
        /// running at the end is shut down through data access or killed before returning.
        /// </summary>
        private bool UpdateFiles(DealerVendorProcess dv, ListViewItem oLVI, bool NetworkConnectionAvailable)
        {
            bool returnValue = true;
            dv.ErrorMessage = string.Empty;
            if (NetworkConnectionAvailable)
            {
                oLVI.SubItems[1].Text = "Updating files...";
                returnValue = dv.CreateProcess(true, true, false);
            }
            else
            {
                oLVI.SubItems[1].Text = "Skipping updates and logging in locally...";
                returnValue = dv.CreateProcess(false, false, true);
            }

            if (returnValue)
            {
                //------------------
                // Wait for updates to finish
                //------------------
                int nTryCount = 0;
                // Ends when the process exits, a data connection already works, the user cancels,
                // or nTryCount passes 240 after about two minutes of 500 ms sleeps.
                while (dv.Process.HasExited == false)
                {
                    if (Cancel)
                    {
                        break;
                    }
                    if (RemoteControlConnectionWorks(dv) == true)
                    {
                        break;
                    }
                    if (nTryCount > 240)
                    {
                        break;
                    }
                    Thread.Sleep(500);
                    nTryCount++;
                }

                //Get where the updates processes is up to.
                int nExitCode = 0;  // anything is fine, except 131072.
                try
                {
                    // ExitCode throws while the process is still running. In that case nExitCode
                    // stays 0 and passes the check below.
                    nExitCode = dv.Process.ExitCode;
                }
                catch { }
                // Only the first matching reason is reported: cancel, then timeout, then the
                // 131072 exit code, which is shown as a declined EULA.
                if (Cancel)
                {
                    oLVI.SubItems[1].Text = "Error";
                    oLVI.BackColor = Color.Red;
                    dv.ErrorMessage = "User requested cancel";
                    m_bFoundError = true;
                    m_bContinueWithOutUserClick = false;
                    returnValue = false;
                }
                else if (nTryCount > 240)
                {
                    oLVI.SubItems[1].Text = "Error";
                    oLVI.BackColor = Color.Red;
                    dv.ErrorMessage = "The system has timed out trying to update";
                    m_bFoundError = true;
                    m_bContinueWithOutUserClick = false;
                    returnValue = false;
                }
                else if (nExitCode == 131072)
                {
                    oLVI.SubItems[1].Text = "Error";
                    oLVI.BackColor = Color.Red;
                    dv.ErrorMessage = "The EULA was declined";
                    m_bFoundError = true;
                    m_bContinueWithOutUserClick = false;
                    returnValue = false;
                }

                //Wait for the retrieving state to close if and only if there was no other errors.
                if ((returnValue) && dv.Process.HasExited)
                {
                    // Polls once a second for an AutoloaderUpdater or Autoloader process in the
                    // install folder. Two polls that find neither end the wait, not necessarily in
                    // a row. One poll that finds a process not responding ends it at once.
                    // Responding is only ever cleared, never set back to true.
                    int nRetryCounter = 0;
                    bool Responding = true;
                    while (Cancel == false && nRetryCounter < 2)
                    {
                        if (RetrievingUpdates(dv, ref Responding) == false)
                        {
                            nRetryCounter++;
                        }
                        else
                        {
                            if (Responding == false)
                            {
                                break;
                            }
                        }
                        Thread.Sleep(1000);
                    }
                    if (Cancel)
                    {
                        oLVI.SubItems[1].Text = "Error";
                        oLVI.BackColor = Color.Red;
                        dv.ErrorMessage = "User requested cancel";
                        m_bFoundError = true;
                        m_bContinueWithOutUserClick = false;
                        returnValue = false;
                    }
                    else if (Responding == false)
                    {
                        oLVI.SubItems[1].Text = "Error";
                        oLVI.BackColor = Color.Red;
                        dv.ErrorMessage = "The remote system is not responding";
                        m_bFoundError = true;
                        m_bContinueWithOutUserClick = false;
                        returnValue = false;

                        // Only processes from this install folder that are also not responding are
                        // killed.
                        KillAutoloaderProcessesNotResponding(dv);
                    }
                }

                //------------------
                // Unless the process is already closed, call the Quit function
                //------------------
                if (dv.Process.HasExited == false)
                {
                    // A process that is still running and has data access is asked to shut down.
                    // Otherwise it is killed, and a success becomes a not-responding error.
                    if (returnValue == true  && dv.DealerVendorRemoteDataAccess != null)
                    {
                        if (dv.ShutDownDataAccess(true) == false)
                        {
                            oLVI.SubItems[1].Text = "Error";
                            oLVI.BackColor = Color.Red;
                            dv.ErrorMessage = "The remote system is not responding";
                            m_bFoundError = true;
                            m_bContinueWithOutUserClick = false;
                            returnValue = false;
                        }
                    }
                    else
                    {
                        dv.KillProcess();
                        if (returnValue == true)
                        {
                            oLVI.SubItems[1].Text = "Error";
                            oLVI.BackColor = Color.Red;
                            dv.ErrorMessage = "The remote system is not responding";
                            returnValue = false;
                            m_bFoundError = true;
                            m_bContinueWithOutUserClick = false;
                        }
                    }
                }
            }
            else
            {
                // CreateProcess returned false, so there is no process to wait on.
                oLVI.SubItems[1].Text = "Error";
                oLVI.BackColor = Color.Red;
                dv.ErrorMessage = "Unable to start the remote system";
                m_bFoundError = true;
                m_bContinueWithOutUserClick = false;
                returnValue = false;
            }

            return returnValue;
        }

        /// <summary>
        /// Checks AutoloaderUpdater before Autoloader and returns true if either runs from the
        /// vendor's install folder. bResponding is cleared when the process found is hung.
        /// </summary>
        private bool RetrievingUpdates(DealerVendorProcess dv, ref bool bResponding)
        {
            if (IsProcessRunning("AutoloaderUpdater", dv.InstallLocation, ref bResponding))
            {
                return true;
            }
            else if (IsProcessRunning("Autoloader", dv.InstallLocation, ref bResponding))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Matches by name and by the folder of the main module, compared without trailing
        /// backslashes and ignoring case. Only the first match is checked for responsiveness. Any
        /// error while listing processes yields false.
        /// </summary>
        private bool IsProcessRunning(string sProcessName, string sProcessDirectory, ref bool bResponding)
        {
            try
            {
                foreach (Process oProc in Process.GetProcessesByName(sProcessName))
                {
                    string sPath = String.Empty;
                    try
                    {
                        sPath = oProc.MainModule.FileName;
                        // Keeps only the folder part. A path without a backslash makes Substring
                        // throw, and the catch absorbs it.
                        sPath = sPath.Substring(0, sPath.LastIndexOf(@"\"));
                    }
                    catch
                    {
                        //This is okay as - in 64 bit to 32 bit - it is not always allowed to get main module info.
                    }
                    // A process whose module can't be read keeps an empty path, so it does not
                    // match a non-empty install folder.
                    if (sPath.Equals(sProcessDirectory.TrimEnd(new char[] { '\\' }), StringComparison.InvariantCultureIgnoreCase) && oProc.HasExited == false)
                    {
                        if (oProc.Responding == false && oProc.HasExited == false)
                        {
                            bResponding = false;
                        }
                        return true;
                    }
                }
            }
            catch
            { }
            return false;
        }

        /// <summary>
        /// Tries both process names, so a hung updater and a hung main process from the same folder
        /// are both killed.
        /// </summary>
        private void KillAutoloaderProcessesNotResponding(DealerVendorProcess dv)
        {
            KillProcessNotResponding("AutoloaderUpdater", dv.InstallLocation);
            KillProcessNotResponding("Autoloader", dv.InstallLocation);
        }

        /// <summary>
        /// Uses the same folder match as IsProcessRunning and kills every match that is running and
        /// not responding. Errors are swallowed, so a failed kill silently stops the scan.
        /// </summary>
        private void KillProcessNotResponding(string sProcessName, string sProcessDirectory)
        {
            try
            {
                foreach (Process oProc in Process.GetProcessesByName(sProcessName))
                {
                    string sPath = String.Empty;
                    try
                    {
                        sPath = oProc.MainModule.FileName;
                        sPath = sPath.Substring(0, sPath.LastIndexOf(@"\"));
                    }
                    catch
                    {
                        //This is okay as - in 64 bit to 32 bit - it is not always allowed to get main module info.
                    }
                    if (sPath.Equals(sProcessDirectory.TrimEnd(new char[] { '\\' }), StringComparison.InvariantCultureIgnoreCase) && oProc.HasExited == false && oProc.Responding == false && oProc.HasExited == false)
                    {
                        oProc.Kill();
                    }
                }
            }
            catch
            { }
        }

        /// <summary>
        /// Treats the connection as working once the port file exists under the install folder and
        /// CreateDataAccess does not throw. The file path joins the two parts with a backslash.
        /// </summary>
        private bool RemoteControlConnectionWorks(DealerVendorProcess dv)
        {
            bool bSuccess = false;
            if (System.IO.File.Exists(dv.InstallLocation + @"\" + dv.PortFileLocation))
            {
                try
                {
                    dv.CreateDataAccess();
                    bSuccess = true;
                }
                catch { }
            }
            return bSuccess;
        }

        #endregion

        /// <summary>
        /// Clears m_bRequiresClose first, so a later TerminateByDelegateOnly won't call Close
        /// again. It then sets Cancel once under the lock, so the worker's wait loops stop at their
        /// next poll.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            m_bRequiresClose = false;
            lock (m_oLocker)
            {
                if (m_bAborting == false)
                {
                    AbortWork();
                }
            }
            base.OnClosing(e);
        }
        /// <summary>
        /// A run with any failed row closes with No instead of OK.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            if (m_bFoundError == false)
            {
                DialogResult = DialogResult.OK;
            }
            else
            {
                DialogResult = DialogResult.No;
            }
            Close();
        }

        /// <summary>
        /// MultiSelect is off, so this shows the error text of the one selected row.
        /// </summary>
        private void btnView_Click(object sender, EventArgs e)
        {
            if (lvwVendors.SelectedItems.Count == 1)
            {
                DealerVendorProcess dv = (DealerVendorProcess)lvwVendors.SelectedItems[0].Tag;
                FormViewMessage fvm = new FormViewMessage(dv.ErrorMessage);
                fvm.ShowDialog(this);
            }
        }

        /// <summary>
        /// Only raises the flag. The worker sees it at its next poll and marks the current row as
        /// cancelled.
        /// </summary>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            Cancel = true;
            btnCancel.Enabled = false;
        }

        private void VendorLoginUpdate_Shown(object sender, EventArgs e)
        {
            // Marks the UI as created, so a worker that found errors leaves the form open for the
            // user.
            btnHide.Enabled = !Modal;
            UICreated = true;
        }

        /// <summary>
        /// Marks the UI as gone, so the worker will finish and dispose the form on its own even if
        /// rows failed.
        /// </summary>
        private void btnHide_Click(object sender, EventArgs e)
        {
            Hide();
            UICreated = false;
        }

        #region Windows Form Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout and texts come from the form's resources; the Shown handler and the button clicks
        /// are wired here.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(VendorLoginUpdate));
            this.panelBottom = new System.Windows.Forms.Panel();
            this.btnHide = new System.Windows.Forms.Button();
            this.btnView = new System.Windows.Forms.Button();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.panelMain = new System.Windows.Forms.Panel();
            this.lvwVendors = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.panelBottom.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.btnHide);
            this.panelBottom.Controls.Add(this.btnView);
            this.panelBottom.Controls.Add(this.btnOK);
            this.panelBottom.Controls.Add(this.btnCancel);
            resources.ApplyResources(this.panelBottom, "panelBottom");
            this.panelBottom.Name = "panelBottom";
            // 
            // btnHide
            // 
            resources.ApplyResources(this.btnHide, "btnHide");
            this.btnHide.Name = "btnHide";
            this.btnHide.Click += new System.EventHandler(this.btnHide_Click);
            // 
            // btnView
            // 
            resources.ApplyResources(this.btnView, "btnView");
            this.btnView.Name = "btnView";
            this.btnView.Click += new System.EventHandler(this.btnView_Click);
            // 
            // btnOK
            // 
            resources.ApplyResources(this.btnOK, "btnOK");
            this.btnOK.Name = "btnOK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnCancel
            // 
            resources.ApplyResources(this.btnCancel, "btnCancel");
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.lvwVendors);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // lvwVendors
            // 
            this.lvwVendors.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.lvwVendors, "lvwVendors");
            this.lvwVendors.FullRowSelect = true;
            this.lvwVendors.MultiSelect = false;
            this.lvwVendors.Name = "lvwVendors";
            this.lvwVendors.UseCompatibleStateImageBehavior = false;
            this.lvwVendors.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // VendorLoginUpdate
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.panelBottom);
            this.Name = "VendorLoginUpdate";
            this.Shown += new System.EventHandler(this.VendorLoginUpdate_Shown);
            this.panelBottom.ResumeLayout(false);
            this.panelMain.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }

    /// <summary>
    /// Helper functions for VendorLoginUpdate
    /// </summary>
    public static class VendorLoginUpdateHelper
    {
        #region Private Variables

        /// <summary>
        /// The one form shared by all helper calls. It is replaced when a new run starts and
        /// cleared by FinishUpdatesAndDispose.
        /// </summary>
        private static VendorLoginUpdate m_VLU;

        #endregion

        /// <summary>
        /// Ignores the request while the current form is alive and running; otherwise it creates a
        /// new form and queues the worker on the thread pool. Only a single-vendor update shows the
        /// form at once. A full run stays hidden until ShowUpdatesUI or FinishUpdatesAndDispose
        /// shows it. The form is created on the calling thread, which owns its handle for the
        /// worker's Invoke calls.
        /// </summary>
        public static void VendorLoginUpdate(Icon icon, clsApplicationObject AppObject, DealerVendorProcess vendorToUpdate)
        {
            if (m_VLU != null)
            {
                if (m_VLU.IsDisposed == false)
                {
                    if (m_VLU.IsRunning)
                    {
                        return;
                    }
                }
            }
            m_VLU = new VendorLoginUpdate(icon, AppObject, vendorToUpdate);
            ThreadPool.QueueUserWorkItem(WorkThreadVendorLoginUpdate, m_VLU);
            if (vendorToUpdate != null)
            {
                m_VLU.Show();
            }
        }

        /// <summary>
        /// Reports through a message box when no form exists or the worker has already disposed it.
        /// </summary>
        public static void ShowUpdatesUI()
        {
            if (m_VLU == null || m_VLU.IsDisposed)
            {
                ZALDETIABox.Show(CenterpointUIResources.Strings.ThereAreNoUpdatesCurrentlyInProgress, CenterpointUIResources.Strings.UpdateInformation);
            }
            else
            {
                m_VLU.Show();
            }
        }

        /// <summary>
        /// A still-running form is hidden and then shown again as a modal dialog, because
        /// ShowDialog refuses a form that is already visible. The caller then blocks until
        /// FinishByDelegateOnly sets DialogResult or the user closes the form. The form is then
        /// disposed and the field cleared, even when the run had already finished.
        /// </summary>
        public static void FinishUpdatesAndDispose(IWin32Window owner)
        {
            if (m_VLU != null)
            {
                if (m_VLU.IsDisposed == false)
                {
                    if (m_VLU.IsRunning)
                    {
                        m_VLU.Visible = false;
                        m_VLU.ShowDialog(owner);
                    }
                    m_VLU.Dispose();
                    m_VLU = null;
                }
            }
        }

        #region Private Helpers

        /// <summary>
        /// Creates the delegates first, then runs the whole update on this pool thread. In finally,
        /// Cancel is disabled and IsRunning cleared. When no row failed or the form is not shown,
        /// the dialog result is set and the form disposed. Otherwise the form stays open with its
        /// errors until the user presses OK.
        /// </summary>
        private static void WorkThreadVendorLoginUpdate(Object o)
        {
            VendorLoginUpdate VLU = o as VendorLoginUpdate;
            //- Initalize the dependency trees
            VendorLoginUpdate.NoParameterDelegate oVL_Fin = new VendorLoginUpdate.NoParameterDelegate(VLU.FinishByDelegateOnly);
            VendorLoginUpdate.UpdateControlDelegateBool OKCancelButtonControl = new VendorLoginUpdate.UpdateControlDelegateBool(VLU.SetCancelButtonEnabledProperty);
            try
            {
                VLU.IsRunning = true;
                VLU.RunUpdate();
            }
            catch (ThreadAbortException)
            {
                // Note: Ignore this error - as it comes up when we are trying to close a non-closing thread.
            }
            finally
            {
                if (VLU != null)
                {
                    // Dropped by RunDelegateOnThreadedUI if the form has no handle or the run was
                    // cancelled.
                    RunDelegateOnThreadedUI(VLU, OKCancelButtonControl, new object[] { false }, true);
                    VLU.IsRunning = false;

                    if (VLU.ContinueWithOutUserClick || VLU.UICreated == false)
                    {
                        RunDelegateOnThreadedUI(VLU, oVL_Fin, null, true);
                        if (VLU.IsDisposed == false)
                        {
                            // Dispose runs on the thread that owns the handle when one exists;
                            // otherwise it is called directly.
                            if (VLU.IsHandleCreated)
                            {
                                VLU.Invoke(new MethodInvoker(VLU.Dispose));
                            }
                            else
                            {
                                VLU.Dispose();
                            }
                        }
                        // Clears only the local reference. m_VLU still points at the disposed
                        // form, which the other helpers detect through IsDisposed.
                        VLU = null;
                    }
                }
            }
        }

        /// <summary>
        /// Runs the delegate on the form's UI thread, but only when its handle exists and Cancel is
        /// not set; otherwise the call is dropped. When runAysnc is true the call goes through
        /// Invoke and the worker waits for it; when false it is queued with BeginInvoke. Both calls
        /// in this file pass true. options supplies the delegate's arguments.
        /// </summary>
        private static void RunDelegateOnThreadedUI(VendorLoginUpdate threadedDialog, Delegate inputDelegate, object[] options, bool runAysnc)
        {
            if (threadedDialog.IsHandleCreated == true)
            {
                if (threadedDialog.Cancel == false)
                {
                    if (options != null)
                    {
                        if (runAysnc)
                        {
                            threadedDialog.Invoke(inputDelegate, options);
                        }
                        else
                        {
                            threadedDialog.BeginInvoke(inputDelegate, options);
                        }
                    }
                    else
                    {
                        if (runAysnc)
                        {
                            threadedDialog.Invoke(inputDelegate);
                        }
                        else
                        {
                            threadedDialog.BeginInvoke(inputDelegate);
                        }
                    }
                }
            }
        }

        #endregion
    }
}
