/*
 * Keeps the list of dealer vendor processes and decides which ones to start, stop or restart,
 * capping how many run at once by the machine's physical memory. The public entry points
 * StartNeededVendors, StopVendors, StopAllVendors and StartVendor either run the private worker
 * methods directly or hand them to ASITBox.Show on a new Thread. StartNeededVendors passes its
 * quote and local-mode flag to the worker through the g_oQuote and g_bLocalMode fields, and
 * StopVendors passes its caching flag through m_bStopCachedVendors.
 * RunDealerVendorRemoteDataAccessFunction maps an action to a method on the vendor's remote data
 * access object and calls it. After two socket failures it has restarted the vendor twice, and it
 * gives up on the third.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary;
using Microsoft.VisualBasic.Devices;
using ZALDETIA.ApplicationConfiguration;
using System.Windows.Forms;
using System.Threading;
using System.IO;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class DealerVendorProcessList : List<DealerVendorProcess>
    {
        #region Fields

        /// <summary>
        /// The quote whose vendors StartVendors and GetVendorsToStart work on. StartNeededVendors
        /// sets it just before starting vendors and sets it back to null right after, so null
        /// selects the "no quote" branch of StartVendors.
        /// </summary>
        private clsQuotation g_oQuote;
        /// <summary>
        /// Passed as the third argument to every CreateProcess call. It is set and reset by
        /// StartNeededVendors in the same way as g_oQuote, so it is false whenever no
        /// StartNeededVendors call is running.
        /// </summary>
        private bool g_bLocalMode;
        /// <summary>
        /// Read by StopVendor on non-forced stops. It keeps the value from the last
        /// StopVendors(bool, bool) call until the next one.
        /// </summary>
        private bool m_bStopCachedVendors;

        /// <summary>
        /// Memory usage estimated average: this value is in bytes
        /// </summary>
        private const int m_iMemoryUsagePerVendor = 100 * 1024 * 1000;
        #endregion

        #region Default Constructor

        public DealerVendorProcessList()
        {
            // public default constructor
        }

        /// <summary>
        /// Builds one process per definition, in the order the definitions are enumerated.
        /// </summary>
        public DealerVendorProcessList(DealerVendorDefinitionList vendorDefinitions)
            : this()
        {
            foreach (DealerVendorDefinition definition in vendorDefinitions)
            {
                this.Add(new DealerVendorProcess(definition));
            }
        }
        #endregion

        #region Serialization

        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region Public Properties

        /// <summary>
        /// Divides total physical memory by the per-vendor estimate of 100 * 1024 * 1000 =
        /// 102,400,000 bytes, using integer division. For example, 8,589,934,592 bytes /
        /// 102,400,000 = 83.9, which gives 83 vendors. Less than about 98 MB of memory gives 0.
        /// </summary>
        public static int MaxVendorCount()
        {
            ComputerInfo objComputerInfo = new ComputerInfo();
            return Convert.ToInt32((objComputerInfo.TotalPhysicalMemory / m_iMemoryUsagePerVendor));
        }

        /// <summary>
        /// Linear search by ID that returns the first match in list order, or null when no process
        /// has that ID.
        /// </summary>
        public DealerVendorProcess GetVendor(int ID)
        {
            DealerVendorProcess process = null;

            foreach (DealerVendorProcess baseProcess in this)
            {
                if (baseProcess.ID == ID)
                {
                    process = baseProcess;
                    break;
                }
            }

            return process;
        }

        /// <summary>
        /// Gets and returns the first vendor of the list, and removes it from the list
        /// </summary>
        /// <returns>Returns the first vendor of the list. Returns null there are no vendors in the list</returns>
        public DealerVendorProcess PopVendor()
        {
            DealerVendorProcess process = null;

            if (this.Count > 0)
            {
                process = this[0];
                // Remove takes out the first occurrence of the instance, which here is the element
                // at index 0.
                this.Remove(process);
            }

            return process;
        }

        /// <summary>
        /// If any vendor is still processing, this first shows the StopVendors form modally. Once
        /// the form closes, or if nothing is still processing, it force-stops every running vendor
        /// in the list.
        /// </summary>
        public void StopAllVendors()
        {
            StopVendors stopVendorsForm = new StopVendors(this);
            if (stopVendorsForm.VendorsStillProcessing())
            {
                stopVendorsForm.ShowDialog();
            }

            stopVendorsForm.Dispose();
            stopVendorsForm = null;

            // ForceAStop is true, so caching and background processes do not keep a vendor alive
            // here.
            foreach (DealerVendorProcess process in this)
            {
                this.StopVendor(process, true);
            }
        }

        /// <summary>
        /// With ShowUI, the stop work is handed to ASITBox.Show on a new thread; otherwise it runs
        /// on the caller's thread. An empty list does nothing, and the caching flag is still
        /// stored.
        /// </summary>
        public void StopVendors(bool ShowUI, bool StopCachedVendors)
        {
            // Stored before the worker runs, because StopVendor reads this field rather than
            // taking it as a parameter.
            this.m_bStopCachedVendors = StopCachedVendors;

            if (this.Count > 0)
            {
                if (ShowUI)
                {
                    ASITBox.Show(new Thread(this.StopVendors), DealerVendorResource.Strings.UnloadingVendors, DealerVendorResource.Strings.Vendors);
                    // Don't wait here. this will hold up the I/O thread until window is dismissed.
                }
                else
                {
                    this.StopVendors();
                }
            }
        }

        /// <summary>
        /// Starts only the vendors that a quote needs. With a null quote, it starts caching vendors
        /// up to the memory cap instead.
        /// </summary>
        public void StartNeededVendors(clsQuotation oQuote, bool ShowUI, bool LocalMode)
        {
            if (this.Count > 0)
            {
                // A quote with no dealer vendors returns early and leaves the fields untouched. A
                // null quote always goes on.
                if ((oQuote == null) || (oQuote.DealerVendors.Count > 0))
                {
                    this.g_bLocalMode = LocalMode;
                    this.g_oQuote = oQuote;
                    // With a quote, nothing is started unless at least one of its vendors is found
                    // in this list, is valid, has a login and path, and is not already running.
                    if ((this.g_oQuote == null) || (this.GetVendorsToStart().Count > 0))
                    {
                        if (ShowUI)
                        {
                            ASITBox.Show(new Thread(this.StartVendors), DealerVendorResource.Strings.LoadingVendors, DealerVendorResource.Strings.Vendors);
                        }
                        else
                        {
                            StartVendors();
                        }
                    }
                    // Cleared so that later calls to StartVendor(object) and GetVendorsToStart do
                    // not see this quote or local mode.
                    this.g_oQuote = null;
                    this.g_bLocalMode = false;
                }
            }
        }


        /// <summary>
        /// Calls the action's remote function on the vendor and returns that function's bool
        /// result. It returns false when all three connection attempts fail. Only SocketException
        /// is caught; any other exception reaches the caller. connectedToVendor is true only after
        /// a call returns without throwing. output starts as a fresh object, so it is non-null on
        /// failure unless the remote function sets it to null.
        /// </summary>
        public bool RunDealerVendorRemoteDataAccessFunction(clsApplicationConfiguration appConfig, DealerVendorProcess vendor, RunFunctionAction vendorFunction, DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output, out bool connectedToVendor)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            connectedToVendor = false;
            bool showVendorError = false;
            bool okToTryAgain = true;
            int vendorConnectionErrorCount = 0;
            while (okToTryAgain)
            {
                try
                {
                    // When the configuration asks for it, an OK-only message box announces the
                    // call before every attempt, retries included.
                    if (appConfig.PromptUserBeforeRemoteVendorCall)
                    {
                        MessageBox.Show(string.Format(DealerVendorResource.Strings.VendorSystemPromptText, vendorFunction.ToString(), vendor.Name), DealerVendorResource.Strings.Vendors, MessageBoxButtons.OK);
                    }
                    // The delegate is rebuilt on each attempt. This means that after a restart it
                    // binds to whatever data access object the vendor holds at that point.
                    DealerVendorRemoteDataAccessCall runRemoteDataAccessFunction = CreateDealerVendorRemoteDataAccessCall(vendorFunction, vendor);
                    showVendorError = runRemoteDataAccessFunction(input, out output);
                    connectedToVendor = true;
                    okToTryAgain = false;
                }
                catch (System.Net.Sockets.SocketException)
                {
                    //
                    // Cannt connect, try restarting
                    //
                    connectedToVendor = false;
                    vendorConnectionErrorCount++;
                    // Trace: the first failure gives count 1, which leads to a kill and restart.
                    // The second failure gives count 2, another restart. The third failure gives
                    // count 3, which shows the failure message and ends the loop.
                    if (vendorConnectionErrorCount == 3)
                    {
                        okToTryAgain = false;
                        MessageBox.Show(DealerVendorResource.Strings.VendorSystemConnectionFailureText, DealerVendorResource.Strings.Vendors, MessageBoxButtons.OK);
                    }
                    else
                    {
                        // The old process is killed before StartVendor runs, so the restart
                        // creates a fresh process. The retry dialog is shown while it waits for
                        // the port file.
                        vendor.KillProcess();
                        StartVendor(vendor, true, true);
                    }
                }
            }

            return showVendorError;
        }

        /// <summary>
        /// Maps each supported action to the matching method on the vendor's remote data access
        /// object. The delegate is bound to the object the vendor holds at the moment this runs.
        /// </summary>
        private static DealerVendorRemoteDataAccessCall CreateDealerVendorRemoteDataAccessCall(RunFunctionAction vendorAction, DealerVendorProcess vendor)
        {
            DealerVendorRemoteDataAccessCall runRemoteDataAccessFunction = null;

            switch (vendorAction)
            {
                case RunFunctionAction.BookQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.BookQuote;
                    break;
                case RunFunctionAction.CertifyQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.CertifyQuote;
                    break;
                case RunFunctionAction.ContractQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.ContractQuote;
                    break;
                case RunFunctionAction.CopyLineAcrossQuotes:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.CopyLineItemsAcrossQuotes;
                    break;
                case RunFunctionAction.CopyQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.CopyQuote;
                    break;
                case RunFunctionAction.NewQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.CreateNewQuote;
                    break;
                case RunFunctionAction.DownloadQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.DownloadQuote;
                    break;
                case RunFunctionAction.EditQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.EditQuote;
                    break;
                case RunFunctionAction.EngineerQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.EngineerQuote;
                    break;
                case RunFunctionAction.GetVendorSecurity:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.GetVendorSecurity;
                    break;
                case RunFunctionAction.LeadTimeQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.LeadTimeQuote;
                    break;
                case RunFunctionAction.OrderQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.OrderQuote;
                    break;
                case RunFunctionAction.ProcessMessagesForQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.UpdateQuote;
                    break;
                case RunFunctionAction.TemplateChanges:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.MakeTemplateChanges;
                    break;
                case RunFunctionAction.SaveQuote:
                    runRemoteDataAccessFunction = vendor.DealerVendorRemoteDataAccess.SaveQuote;
                    break;
                // Any action not listed, RunFunctionAction.Unknown for example, throws a plain
                // Exception. RunDealerVendorRemoteDataAccessFunction does not catch it.
                default:
                    throw new Exception(DealerVendorResource.Strings.CreateDealerVendorRemoteDataAccessCallInvalidAction);
            }

            return runRemoteDataAccessFunction;
        }

        /// <summary>
        /// Asks each running vendor for its security XML and returns it keyed by vendor ID. Vendors
        /// whose call returns false are left out, so the result can be empty.
        /// </summary>
        public Dictionary<int, string> GetVendorSecurity(clsApplicationConfiguration appConfig)
        {
            Dictionary<int, string> vendorSecurity = new Dictionary<int, string>();

            DealerVendorProcessList runningVendors = GetRunningVendors();

            foreach (DealerVendorProcess vendor in runningVendors)
            {
                // If the same ID appears twice among the running vendors, the earlier entry is
                // dropped first. The last call then decides whether the ID appears at all, and Add
                // never meets a duplicate key.
                if (vendorSecurity.ContainsKey(vendor.ID))
                {
                    vendorSecurity.Remove(vendor.ID);
                }

                bool workThroughCallBackSoCanIgnore;

                DealerVendorRemoteDataAccessInputParameter input = new DealerVendorRemoteDataAccessInputParameter();
                input.QuoteInputData = new QuoteInputData(RunFunctionAction.GetVendorSecurity);
                input.QuoteInputData.VendorID = vendor.ID;
                DealerVendorRemoteDataAccessOutputParameter output;

                // The connected flag is ignored; only the function's return value decides whether
                // the XML is kept.
                if (RunDealerVendorRemoteDataAccessFunction(appConfig, vendor, RunFunctionAction.GetVendorSecurity, input, out output, out workThroughCallBackSoCanIgnore) == true)
                {
                    vendorSecurity.Add(vendor.ID, output.VendorSecurityXML);
                }
            }

            return vendorSecurity;
        }



        #region Public Properties

        /// <summary>
        /// True as soon as any process has type Integrated, and false for an empty list.
        /// </summary>
        public bool HasRemoteVendors
        {
            get
            {
                foreach (DealerVendorProcess process in this)
                {
                    if (process.Type == DealerVendorType.Integrated)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        #endregion

        #region Vendor Starting/Shutting Down

        /// <summary>
        /// Stops the first "N" vendors of an ordered list, "N" being the amount of excess vendors currently open
        /// </summary>
        private void StopVendors()
        {
            // With more vendors running than the memory cap allows, the excess is force-stopped in
            // the order given by GetVendorsThatCanStop. Otherwise every vendor gets a non-forced
            // stop, which honours caching and background work.
            DealerVendorProcessList runningVendors = this.GetRunningVendors();
            int maxVendorCount = MaxVendorCount();

            if (runningVendors.Count > maxVendorCount)
            {
                // Example: with 10 running and a cap of 7, up to 3 vendors are stopped. Fewer are
                // stopped if the candidate list runs out first.
                int vendorsToStop = runningVendors.Count - maxVendorCount;
                DealerVendorProcessList vendorsToCheck = this.GetVendorsThatCanStop(null, runningVendors);
                while (vendorsToStop > 0 && vendorsToCheck.Count > 0)
                {
                    DealerVendorProcess vendor = vendorsToCheck.PopVendor();
                    this.StopVendor(vendor, true);
                    vendorsToStop--;
                }
            }
            else
            {
                // The non-forced path, where StopVendor decides for each vendor using
                // m_bStopCachedVendors.
                foreach (DealerVendorProcess process in this)
                {
                    this.StopVendor(process, false);
                }
            }

        }

        /// <summary>
        /// Stops a given vendor if it is running
        /// </summary>
        /// <param name="dv">The vendor to stop</param>
        /// <param name="ForceAStop">If True, forced stop</param>
        public void StopVendor(DealerVendorProcess dv, bool ForceAStop)
        {
            // Only running vendors are touched. Because && binds tighter than ||, the test reads:
            // force, or else (no caching or caching stops allowed) and no background processes.
            if (dv.IsRunning)
            {
                if (ForceAStop ||
                    (!dv.EnableCaching || m_bStopCachedVendors == true) &&
                    !dv.HasBackgroundProcesses)
                {
                    dv.ShutDownDataAccess();
                }
            }
        }

        /// <summary>
        /// Given a vendor, either starts it or restarts it
        /// </summary>
        /// <param name="vendor">Vendor to Start</param>
        /// <param name="showThreadedDialog">If True, shows a Threaded dialog notifying the user of the import activity</param>
        /// <param name="restart">If True, restarts the vendor. Otherwise, just starts it</param>
        public void StartVendor(DealerVendorProcess vendor, bool showThreadedDialog, bool restart)
        {
            // With a dialog, the private StartVendor(object) runs on a new thread, and the vendor
            // is passed to it through ASITBox.Show. The dialog text depends on restart; otherwise
            // the start runs inline. The restart flag changes only the dialog text.
            if (showThreadedDialog)
            {
                string dialogTextToShow = string.Empty;
                string dialogTitle = DealerVendorResource.Strings.Vendors;
                if (restart == true)
                {
                    dialogTextToShow = DealerVendorResource.Strings.RetryVendorConnection;
                }
                else
                {
                    dialogTextToShow = DealerVendorResource.Strings.LoadingVendor;
                }
                ASITBox.Show(new Thread(this.StartVendor), dialogTextToShow, dialogTitle, vendor);
            }
            else
            {
                this.StartVendor((object)vendor);
            }
        }

        /// <summary>
        /// Takes an object parameter so that it can serve as a thread start method. A null or
        /// non-process argument does nothing.
        /// </summary>
        private void StartVendor(object param)
        {
            DealerVendorProcess vendorToStart = param as DealerVendorProcess;
            if (vendorToStart != null)
            {
                bool vendorInCollection = false;

                //pretty redundant, but just to make sure the object passed in is in the collection
                foreach (DealerVendorProcess processToStart in this)
                {
                    // Matches by ID and switches to the list's own instance, so a different object
                    // with the same ID starts the stored process. An ID not in the list starts
                    // nothing.
                    if (processToStart.ID == vendorToStart.ID)
                    {
                        vendorToStart = processToStart;
                        vendorInCollection = true;
                        break;
                    }
                }

                if (vendorInCollection)
                {
                    // After a successful CreateProcess, this polls every 500 ms for a working
                    // connection. Trace: checks happen at i = 0 through 241 and the loop breaks
                    // when i reaches 241. That is up to 242 checks and 241 sleeps, about 120.5
                    // seconds, and then it returns even if no connection was made.
                    if (vendorToStart.CreateProcess(false, false, g_bLocalMode) == true)
                    {
                        const int maxNumberOfTimesToTry = 240;
                        const int groupitoWaitBetweenAttemptsInMilliseconds = 500;
                        int i = 0;
                        while (!RemoteControlConnectionWorks(vendorToStart))
                        {
                            if (i > maxNumberOfTimesToTry)
                            {
                                break;
                            }

                            Thread.Sleep(groupitoWaitBetweenAttemptsInMilliseconds);
                            i++;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Main routine that does the starting of the vendors
        /// </summary>
        private void StartVendors()
        {
            // Quote branch: memory is made for the quote's vendors first, then each one is started
            // and waited on in turn.
            if (this.g_oQuote != null)
            {
                DealerVendorProcessList vendors = this.GetVendorsToStart();
                DealerVendorProcessList runningVendors = this.GetRunningVendors();

                int maxVendorCount = MaxVendorCount();
                int definedVendorsCount = runningVendors.Count + vendors.Count;
                // Example: with a cap of 5, 4 vendors running and 3 to start, the total is 7, so 2
                // running vendors are candidates to stop.
                if (definedVendorsCount > maxVendorCount)
                {
                    int vendorsToStop = definedVendorsCount - maxVendorCount;
                    // Only running vendors the quote does not use are candidates. If too few
                    // exist, the new vendors are still started above the cap.
                    DealerVendorProcessList vendorsToCheck = this.GetVendorsThatCanStop(this.g_oQuote, runningVendors);
                    while (vendorsToStop > 0 && vendorsToCheck.Count > 0)
                    {
                        DealerVendorProcess vendor = vendorsToCheck.PopVendor();
                        this.StopVendor(vendor, true);
                        vendorsToStop--;
                    }
                }

                // Each vendor gets the same wait of up to about 120.5 seconds as in
                // StartVendor(object), so starting several can take that long for each one.
                foreach (DealerVendorProcess vendor in vendors)
                {
                    if (vendor.CreateProcess(false, false, g_bLocalMode) == true)
                    {
                        const int maxNumberOfTimesToTry = 240;
                        const int groupitoWaitBetweenAttemptsInMilliseconds = 500;
                        int i = 0;
                        while (!RemoteControlConnectionWorks(vendor))
                        {
                            if (i > maxNumberOfTimesToTry)
                            {
                                break;
                            }

                            Thread.Sleep(groupitoWaitBetweenAttemptsInMilliseconds);
                            i++;
                        }
                    }
                }
            }
            else
            {
                // No-quote branch: free slots up to the cap are filled with caching vendors in
                // list order. Nothing is started when running vendors already reach the cap.
                DealerVendorProcessList runningVendors = this.GetRunningVendors();

                int maxVendorCount = MaxVendorCount();
                if (runningVendors.Count < maxVendorCount)
                {
                    int definedVendorsCount = maxVendorCount - runningVendors.Count;
                    foreach (DealerVendorProcess vendor in this)
                    {
                        if (definedVendorsCount <= 0)
                        {
                            break;
                        }

                        // Skips vendors that do not cache, lack a login or path, are invalid or
                        // are already running.
                        if (vendor.EnableCaching && vendor.HasLoginAndPath && vendor.IsValid && !vendor.IsRunning)
                        {
                            if (vendor.CreateProcess(false, false, g_bLocalMode) == true)
                            {
                                const int maxNumberOfTimesToTry = 240;
                                const int groupitoWaitBetweenAttemptsInMilliseconds = 500;
                                int i = 0;
                                while (!RemoteControlConnectionWorks(vendor))
                                {
                                    if (i > maxNumberOfTimesToTry)
                                    {
                                        break;
                                    }

                                    Thread.Sleep(groupitoWaitBetweenAttemptsInMilliseconds);
                                    i++;
                                }

                                // A slot is used up only when CreateProcess succeeds, even if the
                                // connection wait timed out. Failed starts let later vendors try.
                                definedVendorsCount--;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns running vendors in the order they should be stopped, and the caller pops from
        /// the front. With a quote, the list holds only running vendors that the quote does not
        /// use, in running-list order.
        /// </summary>
        private DealerVendorProcessList GetVendorsThatCanStop(clsQuotation Quote, DealerVendorProcessList runningVendors)
        {
            DealerVendorProcessList newList = new DealerVendorProcessList();
            if (Quote != null)
            {
                //This GetVendorList() returns the actual Vendor list in the quote.
                DealerVendorQuoteList quoteList = Quote.DealerVendors.GetVendorList();
                foreach (DealerVendorProcess process in runningVendors)
                {
                    bool isVendorInList = false;
                    foreach (DealerVendorQuote vendorInList in quoteList)
                    {
                        if (process.ID == vendorInList.VendorID)
                        {
                            isVendorInList = true;
                            break;
                        }
                    }

                    if (isVendorInList == false)
                    {
                        newList.Add(process);
                    }
                }
            }
            else
            {
                // people with background processes or caching are safe
                foreach (DealerVendorProcess process in runningVendors)
                {
                    // Tier order without a quote: first vendors with neither caching nor
                    // background processes, then all without background processes, then all
                    // without caching, then the rest. A vendor can appear in several tiers, so it
                    // can appear more than once in the list.
                    if (!process.EnableCaching && !process.HasBackgroundProcesses)
                    {
                        newList.Add(process);
                    }
                }

                // second tier is background processes with caching
                foreach (DealerVendorProcess process in runningVendors)
                {
                    if (!process.HasBackgroundProcesses)
                    {
                        newList.Add(process);
                    }
                }

                // third tier is caching only
                foreach (DealerVendorProcess process in runningVendors)
                {
                    if (!process.EnableCaching)
                    {
                        newList.Add(process);
                    }
                }

                // The last tier adds vendors that have both caching and background processes,
                // which are the ones not added by any earlier tier.
                foreach (DealerVendorProcess process in runningVendors)
                {
                    if (!newList.Contains(process))
                    {
                        newList.Add(process);
                    }
                }
            }

            return newList;
        }

        /// <summary>
        /// Gets all the running vendors
        /// </summary>
        /// <returns>Returns all the running vendors</returns>
        public DealerVendorProcessList GetRunningVendors()
        {
            DealerVendorProcessList newList = new DealerVendorProcessList();

            // Walks backwards, so the result lists running vendors in reverse of this list's
            // order. That reverse order is the order used to pick stop candidates above.
            for (int i = this.Count - 1; i > -1; i--)
            {
                DealerVendorProcess process = this[i];
                if (process.IsRunning)
                {
                    newList.Add(process);
                }
            }

            return newList;
        }

        /// <summary>
        /// Returns all the vendors in the quote that can be started
        /// </summary>
        /// <returns>Returns the vendors to start</returns>
        private DealerVendorProcessList GetVendorsToStart()
        {
            DealerVendorProcessList newList = new DealerVendorProcessList();

            // Without a quote, the result is always empty.
            if (this.g_oQuote != null)
            {
                foreach (DealerVendorQuote quoteVendor in this.g_oQuote.DealerVendors.GetVendorList())
                {
                    DealerVendorProcess process = this.GetVendor(quoteVendor.VendorID);
                    // Quote vendor IDs with no matching process in this list are skipped silently.
                    if (process != null && process.HasLoginAndPath && process.IsValid && !process.IsRunning)
                    {
                        newList.Add(process);
                    }
                }
            }

            return newList;
        }

        /// <summary>
        /// Returns whether or not a vendor can be connected to remotely
        /// </summary>
        /// <param name="dv">Vendor to check for</param>
        /// <returns>Returns whether or not a vendor can be connected to remotely</returns>
        private bool RemoteControlConnectionWorks(DealerVendorProcess dv)
        {
            bool connectionWorks = false;

            // The port file must exist under the install folder before a connection is tried. Any
            // exception from CreateDataAccess counts as "not connected yet" rather than failing
            // the start.
            if (File.Exists(dv.InstallLocation + "\\" + dv.PortFileLocation))
            {

                try
                {
                    dv.CreateDataAccess();
                    connectionWorks = true;
                }
                catch
                {
                }
            }

            return connectionWorks;
        }

        #endregion

        #endregion
    }
}
