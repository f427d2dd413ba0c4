/*
 * Hosts a local .NET Remoting endpoint through which another application on the same machine
 * drives this one: create, edit, delete and process quotes, query security, and request shutdown.
 * The host application builds one instance with the three-argument constructor, which fills the
 * static fields, then calls Initalize to open a TCP channel on a free port, publish the type as a
 * singleton named "VendorSystem", and write the port to a file for the client to read. Remoting
 * creates its own instance with the parameterless constructor, and its RunFunction calls turn
 * serialized requests into raises of static events the host application handles. Errors gather in
 * a static list that the client polls with HasException and drains through RemoteErrorMessages.
 * Results go back to the client through the QuoteClosed event.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Contexts;
using System.Runtime.Serialization.Formatters;
using System.IO;
using ZALDETIA.ApplicationObject;
using WeltaRia.Log;
using System.Runtime.Remoting.Channels;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;
using System.Runtime.Remoting.Lifetime;
using ZALDETIA.Versioning;

namespace WeltaRia
{
    internal class VendorRemoteHost : MarshalByRefObject, IVendorRemoteInterface
    {
        #region events..
        /// <summary>
        /// Static, so the instance that remoting creates can reach the host application's handlers
        /// without holding any reference to it; RunFunction checks each one for null before raising
        /// it.
        /// </summary>
        public static event OnShutDownApplication ShutdownApplication = null;
        public static event OnCreateNewQuote CreateNewQuote = null;
        public static event OnEditQuote EditQuote = null;
        public static event OnQuoteAction QuoteAction = null;
        public static event OnGetVendorSecurity GetSecurity = null;
        //External events..
        public event OnQuoteClosed _QuoteClosed = null;
        /// <summary>
        /// Custom accessors wrap the public _QuoteClosed field so that subscribing also records
        /// this instance in a static field, where QuoteIsClosed on a different instance can find
        /// it.
        /// </summary>
        public event OnQuoteClosed QuoteClosed
        {
            add
            {
                // m_oLog is static and is only assigned by the three-argument constructor, so a
                // client can subscribe only after that constructor has run.
                m_oLog.PostMessage("client wiring QuoteClosed");
                //holds a ref 
                m_oQuoteClosedEventHolder = this;
                // The subscriber is a remote client delegate, which the channel can carry only
                // because Initalize sets the server formatter's TypeFilterLevel to Full.
                _QuoteClosed += value;
            }
            remove
            {
                _QuoteClosed -= value;
                // Clears the static holder on any removal, so QuoteIsClosed calls on other
                // instances stop reaching subscribers through it.
                m_oQuoteClosedEventHolder = null;
            }
        }
        #endregion
        #region private vars
        /// <summary>
        /// Instance field set by Initalize and used by Dispose, so both must be called on the same
        /// object, the one the host application built.
        /// </summary>
        private TcpChannel m_oTSC = null;
        /// <summary>
        /// Limits how many nested exceptions CreateErrorMessage writes out; deeper inner exceptions
        /// are dropped.
        /// </summary>
        private const int m_iMaxErrorDepth = 5;
        private const string m_sLogFileName = "VendorHost.log";
        /// <summary>
        /// Shared by every instance, so RunFunction, ShutDown and the error-list accessors run one
        /// at a time across remoting threads; Monitor locks are reentrant, so ErrorList can be read
        /// inside RunFunction's lock.
        /// </summary>
        private static object StaticLock = new object();
        private static string m_sAppPath;
        /// <summary>
        /// Static fields below are filled by the three-argument constructor and read by the
        /// instance remoting creates, so that constructor must run before the first client call.
        /// </summary>
        private static clsApplicationObject m_oAppObject = null;
        private static LogUtility m_oLog = null;
        private static LoginState m_eLoginState;
        /// <summary>
        /// OkToRun refuses work while this is true; the finally blocks in RunFunction and ShutDown
        /// set it back to false, and Dispose waits on it.
        /// </summary>
        private static bool m_bRunningFunction;
        private static Guid m_gClosedQuoteID = Guid.Empty;
        /// <summary>
        /// One list for all instances; the parameterless constructor replaces it, and reading
        /// RemoteErrorMessages empties it.
        /// </summary>
        private static RemoteErrorMessageList m_oErrorMessageList = null;
        /// <summary>
        /// Holds whichever instance a client subscribed QuoteClosed on, so QuoteIsClosed called on
        /// another instance can still raise that instance's event.
        /// </summary>
        private static VendorRemoteHost m_oQuoteClosedEventHolder = null;
        private static WeltaRia.ProgrammingPoints.AProgrammingPoints m_oProgrammingPoints = null;
        #endregion
        #region constructors...
        /// <summary>
        /// Used by remoting for the published singleton; it depends on the static log already
        /// existing.
        /// </summary>
        public VendorRemoteHost()
        {
            m_oLog.PostMessage("External user connection");
            // Replaces the shared error list, so any messages added before this instance was
            // created are dropped.
            ErrorList = new RemoteErrorMessageList();
        }

        /// <summary>
        /// Called by the host application; it sets only static state apart from the later m_oTSC
        /// assignment in Initalize, and opens the log file under the application path.
        /// </summary>
        public VendorRemoteHost(clsApplicationObject AppObject, LoginState loginState, WeltaRia.ProgrammingPoints.AProgrammingPoints programmingPoints)
        {
            m_oAppObject = AppObject;
            m_eLoginState = loginState;
            m_sAppPath = m_oAppObject.AppPath;
            m_oLog = new LogUtility(m_sAppPath, m_sLogFileName);
            m_oProgrammingPoints = programmingPoints;
        }

        #endregion
        #region remote exposed properties...

        /// <summary>
        /// A null lease means remoting never times out the singleton, so the client keeps talking
        /// to the same object for the life of the channel.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Lets a client test the connection; any failure surfaces as a remoting exception on the
        /// client side, not as false.
        /// </summary>
        public bool IsAlive()
        {
            return true;
        }

        public string GetVersion()
        {
            string retVal = "0.0.0.0";
            try
            {
                retVal = GetAppVersionInfo();
            }
            catch (Exception Exc)
            {
                ErrorList.AddErrorMessage(CreateErrorMessage(Exc));
                m_oLog.PostMessage(Exc);
            }
            return retVal;
        }

        /// <summary>
        /// Runs a request under StaticLock and returns the handler's result, or false when OkToRun
        /// refuses, no handler is wired, the action is unknown, or an exception is thrown.
        /// </summary>
        public bool RunFunction(string InputData, out string OutPutData)
        {
            m_oLog.PostMessage("RunFunction hit");
            bool retVal = false;
            OutPutData = null;
            lock (StaticLock)
            {
                // OkToRun(false) requires vendor mode to be allowed in config, a LoginPass login
                // state, and no function already running; a refusal leaves its reason in the error
                // list.
                if (OkToRun(false))
                {
                    try
                    {
                        //determine type of action..
                        RunFunctionBaseClass data = new RunFunctionBaseClass();
                        // First pass only reads the Action; each case then parses the same
                        // InputData again into a QuoteInputData carrying the quote details.
                        data.LoadSerialization(InputData);
                        m_oLog.PostMessage("external user requested action of " + data.Action.ToString());
                        switch (data.Action)
                        {
                            case RunFunctionAction.CreateNewQuote:
                                // Create New Quote..
                                QuoteInputData newQuoteData = new QuoteInputData(default(RunFunctionAction));
                                newQuoteData.LoadSerialization(InputData);
                                // CreateNewQuote returns nothing, so the request counts as
                                // successful whenever a handler is wired, whatever the handler
                                // does.
                                if (CreateNewQuote != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    // The handler runs synchronously on the remoting thread while
                                    // StaticLock is held, so no other client request or ShutDown
                                    // can start until it returns.
                                    CreateNewQuote(newQuoteData);
                                    retVal = true;
                                }
                                break;
                            case RunFunctionAction.EditQuote:
                                //Edit Quote
                                QuoteInputData editQuote = new QuoteInputData(default(RunFunctionAction));
                                editQuote.LoadSerialization(InputData);
                                if (EditQuote != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    // Returns the EditQuote handler's result directly, unlike
                                    // CreateNewQuote which always reports true.
                                    retVal = EditQuote(editQuote);
                                }
                                break;
                            case RunFunctionAction.Delete:
                                //Delete Quote
                                QuoteInputData delLoadQuote = new QuoteInputData(default(RunFunctionAction));
                                delLoadQuote.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    // The third argument to QuoteAction is SuppressUI; the cases
                                    // here pass false, while SaveQuoteAsTemplate,
                                    // ProcessMessagesForQuote, Refresh, MarkDirty and MarkClean
                                    // pass true.
                                    retVal = QuoteAction(delLoadQuote, QuoteActions.Delete, false);
                                }
                                break;
                            case RunFunctionAction.UpdateAvailability:
                                QuoteInputData updateavailQuote = new QuoteInputData(default(RunFunctionAction));
                                updateavailQuote.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(updateavailQuote, QuoteActions.UpdateAvailability, false);
                                }
                                break;
                            case RunFunctionAction.UpdateAutomap:
                                QuoteInputData updateAutoQuote = new QuoteInputData(default(RunFunctionAction));
                                updateAutoQuote.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(updateAutoQuote, QuoteActions.UpdateAutomap, false);
                                }
                                break;
                            case RunFunctionAction.UpdateTimeStampOnly:
                                QuoteInputData updateTimeStampQuote = new QuoteInputData(default(RunFunctionAction));
                                updateTimeStampQuote.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(updateTimeStampQuote, QuoteActions.UpdateTimeStamp, false);
                                }
                                break;
                            case RunFunctionAction.ReservationStatus:
                                QuoteInputData reserveStatus = new QuoteInputData(default(RunFunctionAction));
                                reserveStatus.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(reserveStatus, QuoteActions.ReservationStatus, false);
                                }
                                break;
                            case RunFunctionAction.ApproveReservation:
                                QuoteInputData approveReservation = new QuoteInputData(default(RunFunctionAction));
                                approveReservation.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(approveReservation, QuoteActions.ApproveReservation, false);
                                }
                                break;
                            case RunFunctionAction.EditQuoteNoLoad:
                                QuoteInputData editQuoteNoLoadData = new QuoteInputData(default(RunFunctionAction));
                                editQuoteNoLoadData.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(editQuoteNoLoadData, QuoteActions.EditQuoteNoLoad, false);
                                }
                                break;
                            case RunFunctionAction.SaveQuoteAsTemplate:
                                // SaveQuoteAsTemplate and MarkClean construct their input object
                                // with their own action rather than the default one before the
                                // serialized data is loaded.
                                QuoteInputData saveAsTemplate = new QuoteInputData(RunFunctionAction.SaveQuoteAsTemplate);
                                saveAsTemplate.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(saveAsTemplate, QuoteActions.SaveQuoteAsTemplate, true);
                                }
                                break;
                            case RunFunctionAction.ProcessMessagesForQuote:
                                QuoteInputData processMessagesQID = new QuoteInputData(default(RunFunctionAction));
                                processMessagesQID.LoadSerialization(InputData);
                                // Errors raised by the download check, upload and message
                                // processing collect in this processor's list and are copied to
                                // the client's error list only if every step fails.
                                VendorMessageProcessing messageProcessor = new VendorMessageProcessing(m_oAppObject, m_oProgrammingPoints);
                                bool uploaded = false;
                                bool processed = false;
                                // True when the quote is missing locally and the network is up; no
                                // local upload or processing follows, and the QuoteAction handler
                                // is raised straight away.
                                bool downloaded = messageProcessor.QuoteDownloadNeeded(processMessagesQID.QuoteID);
                                if (!downloaded)
                                {
                                    bool canProceed = true;
                                    //We are good to do more work now
                                    if (m_oAppObject.NetworkIsAvailable)
                                    {

                                        //Check if we need to upload
                                        if (messageProcessor.QuoteUploadNeeded(processMessagesQID.QuoteID))
                                        {
                                            m_oLog.PostMessage("uploading quote : " + processMessagesQID.QuoteID.ToString());
                                            // A failed upload sets canProceed to false, so
                                            // messages are not processed against a quote whose
                                            // local changes did not reach the server.
                                            canProceed = uploaded = messageProcessor.UploadQuote(processMessagesQID.QuoteID);
                                            m_oLog.PostMessage("done uploading quote : " + processMessagesQID.QuoteID.ToString() + " return code is : " + uploaded.ToString());
                                        }

                                    }
                                    if (canProceed)
                                    {
                                        m_oLog.PostMessage("processing quote : " + processMessagesQID.QuoteID.ToString());
                                        // VendorMessageProcessing returns true here if download
                                        // and processing succeed, or if the local last-update time
                                        // ends up later than DealerCopyLastUpdated even when a
                                        // step failed.
                                        processed = messageProcessor.ProcessMessagesForQuote(processMessagesQID.QuoteID, processMessagesQID.DealerCopyLastUpdated);
                                        m_oLog.PostMessage("done processing quote : " + processMessagesQID.QuoteID.ToString() + " return code is : " + processed.ToString());
                                    }
                                }
                                // Example: a dirty local quote that uploads but whose messages
                                // fail to download still counts, because uploaded is true, so the
                                // quote is loaded through the event.
                                if (uploaded || processed || downloaded)
                                {
                                    if (QuoteAction != null)
                                    {
                                        ClosedQuoteID = Guid.Empty;
                                        m_oLog.PostMessage("loading requested quote via event : " + processMessagesQID.QuoteID.ToString());
                                        // Raised with SuppressUI set, and its result becomes
                                        // RunFunction's return value.
                                        retVal = QuoteAction(processMessagesQID, QuoteActions.ProcessMessagesForQuote, true);
                                    }
                                }
                                else
                                {
                                    // Reached when nothing was downloaded, uploaded or processed;
                                    // the processor's messages become the client's error text.
                                    if (messageProcessor.ErrorMessages.Count > 0)
                                    {
                                        //Load messages into the error list
                                        foreach (string errorMessage in messageProcessor.ErrorMessages)
                                        {
                                            ErrorList.AddErrorMessage(errorMessage);
                                        }
                                    }
                                    // Sends QuoteClosed with empty output data so subscribers
                                    // still get a notification that carries no quote.
                                    FireEmptyQuoteClosedEvent();
                                }
                                break;
                            case RunFunctionAction.LogOff:
                                QuoteInputData LogOff = new QuoteInputData(default(RunFunctionAction));
                                LogOff.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(LogOff, QuoteActions.LogOff, false);
                                }
                                break;
                            case RunFunctionAction.Refresh:
                                QuoteInputData refreshQuoteData = new QuoteInputData(default(RunFunctionAction));
                                refreshQuoteData.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(refreshQuoteData, QuoteActions.Refresh, true);
                                }
                                break;
                            case RunFunctionAction.GetVendorSecurity:
                                QuoteInputData vendorSecutoryData = new QuoteInputData(default(RunFunctionAction));
                                vendorSecutoryData.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    // OutPutData stays null for every other action; here it
                                    // carries the string the GetSecurity handler returns for the
                                    // vendor ID.
                                    OutPutData = GetSecurity(vendorSecutoryData.VendorID);
                                    retVal = true;
                                }
                                break;
                            case RunFunctionAction.MarkDirty:
                                QuoteInputData markdirtyQuoteData = new QuoteInputData(default(RunFunctionAction));
                                markdirtyQuoteData.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(markdirtyQuoteData, QuoteActions.MarkDirty, true);
                                }
                                break;
                            case RunFunctionAction.MarkClean:
                                QuoteInputData markcleanQuoteData = new QuoteInputData(RunFunctionAction.MarkClean);
                                markcleanQuoteData.LoadSerialization(InputData);
                                if (QuoteAction != null)
                                {
                                    ClosedQuoteID = Guid.Empty;
                                    retVal = QuoteAction(markcleanQuoteData, QuoteActions.MarkClean, true);
                                }
                                break;
                            // An action value this build's switch does not handle is recorded as
                            // an error and RunFunction returns false.
                            default:
                                string message = "Unable to handle action of " + data.Action.ToString() + " probably due to application versions being different.";
                                ErrorList.AddErrorMessage(message);
                                m_oLog.PostMessage(message);
                                break;

                        }

                    }
                    catch (Exception Exc)
                    {
                        // The exception and up to four inner exceptions are flattened to text for
                        // the client; retVal keeps whatever value it had when the throw happened.
                        ErrorList.AddErrorMessage(CreateErrorMessage(Exc));
                        m_oLog.PostMessage(Exc);
                    }
                    finally
                    {
                        // Runs on every path through the try, including exceptions, so a failed
                        // request does not block later ones.
                        m_bRunningFunction = false;
                    }
                }
            }
            return retVal;
        }


        /// <summary>
        /// Raises ShutdownApplication under the same lock as RunFunction, so a shutdown cannot
        /// start in the middle of a request.
        /// </summary>
        public bool ShutDown()
        {
            bool retVal = false;
            lock (StaticLock)
            {
                // Shutdown skips the config and login checks but still waits for no running
                // function; if one is running it falls through to those checks and then returns
                // false.
                if (OkToRun(true))
                {
                    try
                    {
                        m_oLog.PostMessage("External user is requesting shutdown");
                        if (ShutdownApplication != null)
                        {
                            ShutdownApplication();
                            m_oLog.PostMessage("Requested paradigm.exe shutdown");
                            retVal = true;
                        }
                    }
                    catch (Exception Exc)
                    {
                        ErrorList.AddErrorMessage(CreateErrorMessage(Exc));
                        m_oLog.PostMessage(Exc);
                    }
                    finally
                    {
                        m_bRunningFunction = false;
                    }
                }
            }
            return retVal;
        }

        /// <summary>
        /// Lets the client check for errors without draining them; unlike AddMessage, it reads the
        /// static list without checking it for null.
        /// </summary>
        public bool HasException
        {
            get
            {
                lock (StaticLock)
                {
                    if (m_oErrorMessageList.Count > 0)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
        }

        /// <summary>
        /// Reading is destructive: the serialized messages are returned and the list is emptied in
        /// one locked step, so a second read returns an empty list.
        /// </summary>
        public string RemoteErrorMessages
        {
            get
            {
                lock (StaticLock)
                {
                    string serialData = m_oErrorMessageList.GetSerialization();
                    // Clearing inside the same lock keeps a message added by another thread from
                    // being lost between serialization and clearing.
                    m_oErrorMessageList.Clear();
                    return serialData;
                }
            }
        }
        #endregion
        #region private properties...


        /// <summary>
        /// Wraps the static list in StaticLock; it can be null before remoting has created its
        /// instance.
        /// </summary>
        private RemoteErrorMessageList ErrorList
        {
            get
            {
                lock (StaticLock)
                {
                    return m_oErrorMessageList;
                }
            }
            set
            {
                lock (StaticLock)
                {
                    m_oErrorMessageList = value;
                }
            }
        }
        #endregion
        #region public methods namespace only...
        #region ILifeTime Methods


        /// <summary>
        /// Stops the channel, first waiting for a running function to end for at most about eleven
        /// seconds: the loop sleeps one second for each i from 0 to 10 and breaks when i reaches
        /// 11.
        /// </summary>
        public void Dispose()
        {
            try
            {
                m_oLog.PostMessage("Stopping host...");
                int i = 0;
                //do not allow close if we are handling another request!!!!
                while (m_bRunningFunction)
                {
                    if (i > 10)
                    {
                        break;
                    }
                    System.Threading.Thread.Sleep(1000);
                    i++;
                }
                // The port file goes first so a client does not read a port for a channel that is
                // about to stop listening.
                DeletePortNumberFile();
                m_oTSC.StopListening(null);
                m_oLog.PostMessage("Host Stopped");
            }
            catch
            {
            }
            // A separate try so unregistering is still attempted if stopping failed; errors from
            // both steps are ignored.
            try
            {
                System.Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(m_oTSC);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Any failure is only logged, leaving the host without a channel and possibly without a
        /// port file.
        /// </summary>
        public void Initalize()
        {
            try
            {
                m_oLog.PostMessage("Starting Host...");
                // Removes a port file left by an earlier run so a client never connects to a stale
                // port.
                DeletePortNumberFile();
                //new TSC 
                BinaryServerFormatterSinkProvider ServerProv = new BinaryServerFormatterSinkProvider();
                // Full lets the binary formatter accept object references and delegates, which the
                // QuoteClosed subscription from the client needs.
                ServerProv.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Full;
                BinaryClientFormatterSinkProvider ClientProv = new BinaryClientFormatterSinkProvider();
                System.Collections.IDictionary channelProperties = new System.Collections.Hashtable();
                // Port 0 makes the OS assign a free port, so several instances on one machine do
                // not collide; the real port is read back from ChannelData.
                channelProperties["port"] = 0;  //dynamic port required for multi user!
                // The channel accepts only connections from this machine.
                channelProperties["rejectRemoteRequests"] = true;  //vendor application runs on this machine
                m_oTSC =
    new System.Runtime.Remoting.Channels.Tcp.TcpChannel(channelProperties, ClientProv, ServerProv);
                System.Runtime.Remoting.Channels.ChannelServices.RegisterChannel(m_oTSC, false);

                //this wires up the server object to the process
                System.Runtime.Remoting.RemotingConfiguration.RegisterWellKnownServiceType(
                typeof(VendorRemoteHost), "VendorSystem",
                    System.Runtime.Remoting.WellKnownObjectMode.Singleton);

                //channelData should contain the port number..
                if (m_oTSC.ChannelData != null)
                {
                    // With port 0 the store's URIs carry the assigned port, which
                    // WritePortNumberFile extracts.
                    ChannelDataStore cds = (ChannelDataStore)m_oTSC.ChannelData;
                    WritePortNumberFile(cds);
                    m_oLog.PostMessage("Host Started");
                }
                else
                {
                    m_oLog.PostMessage("unable to determine port number!");
                }
            }
            catch (Exception Exc)
            {
                m_oLog.PostMessage(Exc.Message, Exc.Source, Exc.StackTrace);
            }
        }
        #endregion

        /// <summary>
        /// A null list is ignored; each entry goes through AddMessage, which skips null or empty
        /// strings.
        /// </summary>
        public void AddMessages(List<string> messages)
        {
            if (messages != null)
            {
                foreach (string message in messages)
                {
                    AddMessage(message);
                }
            }
        }

        public void AddMessage(string message)
        {
            // Guards against the list not existing yet and against blank messages, so neither
            // becomes an error entry.
            if (ErrorList != null && !string.IsNullOrEmpty(message))
            {
                ErrorList.AddErrorMessage(message);
            }
        }

        /// <summary>
        /// Sends QuoteClosed output with no quote XML, no quote ID and no completion flag.
        /// </summary>
        public void FireEmptyQuoteClosedEvent()
        {
            QuoteIsClosed(null);
        }

        /// <summary>
        /// Tells the client a background upload finished; the output carries only the quote ID, the
        /// completion flag and the local last-update time.
        /// </summary>
        public void QuoteIsUploaded(Guid UploadedQuoteID)
        {
            QuoteIsClosed(null, UploadedQuoteID);
        }

        public void QuoteIsClosed(clsQuotation quote)
        {
            QuoteIsClosed(quote, Guid.Empty); //this is null - no quote!!!
        }

        /// <summary>
        /// Prefers this instance's own subscribers; otherwise it raises the event on the instance
        /// recorded when a client subscribed, so a call on the host application's instance still
        /// reaches the remote client.
        /// </summary>
        private void QuoteIsClosed(clsQuotation quote, Guid UploadedQuoteID)
        {
            m_oLog.PostMessage("Quote Closed");
            // The event is raised on the calling thread with the serialized output; an exception
            // from the remote subscriber is not caught here.
            if (this._QuoteClosed != null)
            {
                m_oLog.PostMessage("throwing quote closed event");
                _QuoteClosed(CreateOutputData(quote, UploadedQuoteID).GetSerialization());
            }
            else if (m_oQuoteClosedEventHolder != null)
            {
                m_oLog.PostMessage("throwing quote closed event via static ref");
                m_oQuoteClosedEventHolder._QuoteClosed(CreateOutputData(quote, UploadedQuoteID).GetSerialization());
            }
        }

        /// <summary>
        /// Two independent parts: a non-null quote fills XML, ID and dirty flag, and a non-empty
        /// uploaded ID overrides ProcessedQuoteID and adds the upload fields; with null and
        /// Guid.Empty the object stays at its defaults.
        /// </summary>
        private QuoteOutputData CreateOutputData(clsQuotation quote, Guid UploadedQuoteID)
        {
            QuoteOutputData outputData = new QuoteOutputData();
            //only populated if it actually has a quote!
            if (quote != null)
            {
                outputData.QuoteXML = quote.GetSerialization(true);
                outputData.ProcessedQuoteID = quote.QuotationID;
                // Dirty means the local dirty bit equals 1, the same test VendorMessageProcessing
                // uses to decide on an upload; it reads false when the application object is not
                // set.
                outputData.QuoteIsDirty = m_oAppObject != null && m_oAppObject.LocalDataAccess.GetQuoteDirtyBit(quote.QuotationID) == 1;
            }
            // This branch dereferences m_oAppObject without the null check used above.
            if (UploadedQuoteID != Guid.Empty)
            {
                outputData.ProcessedQuoteID = UploadedQuoteID;
                outputData.BackgroundProcessingComplete = true;
                outputData.LastServerUpdate = m_oAppObject.LocalDataAccess.GetLastUpdateTime(UploadedQuoteID);
            }
            return outputData;
        }

        #endregion
        #region private data...
        #region public property implementation.
        /// <summary>
        /// Static backing field, so the value is shared by all instances; each RunFunction action
        /// except GetVendorSecurity and the unknown-action case resets it to Guid.Empty before
        /// raising its handler.
        /// </summary>
        private Guid ClosedQuoteID
        {
            get
            {
                return m_gClosedQuoteID;
            }
            set
            {
                m_gClosedQuoteID = value;
            }
        }


        /// <summary>
        /// Returns whether a request may start; each refusal except the running-function one adds
        /// its reason to the error list.
        /// </summary>
        private bool OkToRun(bool ShutDownRequested)
        {
            bool retVal = false;
            // Example: ShutDown while idle returns true here at once, even if login failed or
            // vendor mode is disabled.
            if (ShutDownRequested && !m_bRunningFunction)
            {
                retVal = true; //you can always QUIT
            }
            else if (!m_oAppObject.AppConfig.AllowUsageAsVendorSystem)
            {
                // Checked before the login state, so a machine not allowed vendor mode reports
                // only this message.
                AddMessage("This system cannot be ran as a vendor - please contact your system admin");
            }
            else if (m_eLoginState != LoginState.LoginPass)
            {
                // The message includes the stored login state, which is fixed when the
                // three-argument constructor runs.
                AddMessage("Authentication failed with a status of: " + m_eLoginState.ToString() + " - please contact your system admin");
            }
            else if (!m_bRunningFunction)
            {
                // All checks passed and no function is running; a running function gives false
                // with no message added.
                retVal = true;
            }
            return retVal;
        }

        /// <summary>
        /// Reads the version from a fixed file name under the application path; GetVersion catches
        /// any failure.
        /// </summary>
        private string GetAppVersionInfo()
        {
            return ApplicationVersioning.ReadVersionFile(m_sAppPath, "FENMERO_App.ver");
        }

        /// <summary>
        /// Starts the depth count at zero so at most m_iMaxErrorDepth exceptions in the chain are
        /// written.
        /// </summary>
        private string CreateErrorMessage(Exception Error)
        {
            int current = 0;
            return CreateErrorMessage(Error, ref current);
        }

        /// <summary>
        /// Recurses through InnerException and counts each level through the ref parameter; for a
        /// chain of seven exceptions, levels 0 to 4 are written and the last two are skipped.
        /// </summary>
        private string CreateErrorMessage(Exception Error, ref int CurrentDepth)
        {
            StringBuilder retVal = new StringBuilder();

            //only go 5 deep!
            if (Error != null && CurrentDepth < m_iMaxErrorDepth)
            {
                retVal.AppendLine("Error Message : " + Error.Message);
                retVal.AppendLine("Error Source : " + Error.Source);
                retVal.AppendLine("Error Type : " + Error.GetType().ToString());
                retVal.AppendLine("Error Stack Trace : " + Error.StackTrace);
                retVal.AppendLine(string.Empty);
                retVal.AppendLine(string.Empty);
                // Incremented before the recursive call, so the inner call sees the new depth and
                // stops once it reaches 5.
                CurrentDepth++;
                retVal.Append(CreateErrorMessage(Error.InnerException, ref CurrentDepth));
            }
            return retVal.ToString();
        }

        /// <summary>
        /// The file path is the application path plus the file name from the application object,
        /// the same path WritePortNumberFile writes.
        /// </summary>
        private void DeletePortNumberFile()
        {
            if (File.Exists(m_sAppPath + @"\" + m_oAppObject.VendorModePortFile))
            {
                System.IO.File.Delete(m_sAppPath + @"\" + m_oAppObject.VendorModePortFile);
            }
        }

        private void WritePortNumberFile(System.Runtime.Remoting.Channels.ChannelDataStore data)
        {
            bool PortFound = false;
            foreach (string uri in data.ChannelUris)
            {
                m_oLog.PostMessage(uri);
                if (uri.StartsWith("tcp://"))
                {
                    // Only the last colon counts, so any colon earlier in the URI does not affect
                    // the result.
                    string Port = uri.Substring(uri.LastIndexOf(':') + 1);
                    WriteFile(m_sAppPath + @"\" + m_oAppObject.VendorModePortFile, Port);
                    m_oLog.PostMessage("Port is: " + Port);
                    PortFound = true;
                    break;
                }
            }
            // Without a port file the client has no way to find the dynamic port, so this is
            // logged as an error.
            if (!PortFound)
            {
                m_oLog.PostMessage("ERROR - cannot determine port. Client will be unable to connect!");
            }
        }

        /// <summary>
        /// Overwrites any existing file; the data is written as a single line with a line ending.
        /// </summary>
        private void WriteFile(string FileName, string Data)
        {
            StreamWriter sw = new StreamWriter(FileName, false);
            sw.WriteLine(Data);
            sw.Flush();
            sw.Close();
        }

        #endregion
        #endregion
        #region delegates

        /// <summary>
        /// The bool returned by a handler becomes RunFunction's return value; SuppressUI is chosen
        /// per action in RunFunction.
        /// </summary>
        public delegate bool OnQuoteAction(QuoteInputData qid, QuoteActions action, bool SuppressUI);
        public delegate void OnShutDownApplication();
        public delegate void OnCreateNewQuote(QuoteInputData InputData);
        public delegate bool OnEditQuote(QuoteInputData InputData);
        public delegate string OnGetVendorSecurity(int VendorID);
        #endregion
    }
}
