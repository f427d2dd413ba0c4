/*
 * Books a quote with the server in two background phases. Each phase runs on a thread-pool worker
 * while a modal progress dialog blocks the UI thread. DoBooking first shows a ZALDETIAThreadBox5
 * while GetServerInfoThreaded decides whether the quote may go up and gathers line item master
 * hash codes. Only when that phase returns Success does DoBooking show a ZALDETIAThreadBox4 while
 * PerformThreadedServerClientCommunicationForBook sends the booking. The workers and the UI thread
 * share the quote, the result code, the reply or error text and the hash codes through the
 * m_oQuote and dah_ fields, and the workers drive the dialogs through RunDelegateOnThreadedUI.
 * DoBooking then turns the final code and text into a message box and a bool result.
 */
namespace ZALDETIA.QuoteManagement
{
	using System;
    using System.Windows.Forms;
	
    using ZALDETIA.ApplicationObject;
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Quotation;
	using ZALDETIA.LocalDataAccess;

    using WeltaRia.DaltaRix;
    using WeltaRia.WebCommon;
    using ZALDETIA.RemoteDataAccess;
	
	public partial class QuoteBook
	{
        #region Private Variables

        /// <summary>
        /// Supplies the configuration, the current user, and the local and remote data access used
        /// by both phases; set once in the constructor.
        /// </summary>
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Quote being booked, read by both workers; set at the start of DoBooking and cleared to
        /// null before it returns.
        /// </summary>
        private clsQuotation m_oQuote;
        /// <summary>
        /// Text handed back from a worker: the server's XML reply after the booking call, or plain
        /// error text written by GetServerInfoThreaded; DoBooking resets it to empty before each
        /// phase.
        /// </summary>
        private string dah_sXMLMessage;
        private string dah_sXMLQuotePackage;
        /// <summary>
        /// Set from the quote's QuotationID just before the booking phase starts.
        /// </summary>
        private Guid dah_gQuoteID;
        /// <summary>
        /// Set from the quote's LastServerUpdate at the same point; it stays MinValue until a
        /// booking phase has started.
        /// </summary>
        private DateTime dah_QuoteLastUpdated = DateTime.MinValue;

        /// <summary>
        /// Holds the booking-phase dialog created in DoBooking.
        /// </summary>
        ZALDETIA.CommonLibrary.ZALDETIAThreadBox4 dah_TB;
        /// <summary>
        /// Hash codes gathered by GetServerInfoThreaded and passed on to the remote DoBooking call;
        /// it is an empty list when the server's copy of the quote is newer than the local one, and
        /// it is replaced only on the paths that fetch or reset it.
        /// </summary>
        private LineItemMasterHashCodeList dah_alHashCodes;
        /// <summary>
        /// Result code written by the workers and read on the UI thread after each dialog closes;
        /// DoBooking resets it to rdarcFail before the booking phase.
        /// </summary>
        private ReturnCodes dah_oRDARC = ReturnCodes.rdarcFail;
        #endregion


        ///Private Variables
        ///***********************************************************
        ///
        ///Public Methods 

		public QuoteBook(clsApplicationObject oAppObject)
		{
			// Only keeps the application object; no server work happens until DoBooking is called.
			m_oAppObject = oAppObject;
		}

        /// <summary>
        /// The quote to save and book, or null when the quote header does not meet the requirements
        /// for submitting (the caller, which holds the header controls, validates them and then lists
        /// the header errors). The header change time is stamped here, as certify and contract do
        /// once the header has validated.
        /// </summary>
        public clsQuotation PrepareQuoteForBook(clsQuotation oQuote, bool bHeaderRequirementsMet, clsApplicationObject oAppObject)
        {
            if (oQuote == null || !bHeaderRequirementsMet)
                return null;

            oQuote.LastQuoteHeaderChange = DateTime.Now;
            return oQuote;
        }


        /// <summary>
        /// Runs both phases and reports the outcome, returning true only when the booking reply was
        /// processed and yielded display text. oQuote is dereferenced on the failure paths too, so
        /// a null returned by PrepareQuoteForBook must not be passed in.
        /// </summary>
        public bool DoBooking(clsQuotation oQuote)
        {
            bool bRetValue = false;
            DialogResult rc;
            ReturnCodes oRDARC = ReturnCodes.rdarcFail;

            m_oQuote = oQuote;
            // Cleared so that error text from an earlier call cannot be shown if the first phase
            // writes none.
            dah_sXMLMessage = "";

            //attempt to get hash codes for any new line item masters
            ZALDETIAThreadBox5 TB5 = new ZALDETIAThreadBox5(string.Format(QuoteManagementResources.Strings.PackagingQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps), QuoteManagementResources.Strings.Booking);
            // The worker is queued before ShowDialog, which blocks this thread until the dialog
            // closes; the worker reports through dah_oRDARC and dah_sXMLMessage rather than
            // through a return value.
            System.Threading.ThreadPool.QueueUserWorkItem(new System.Threading.WaitCallback(GetServerInfoThreaded), TB5);
            TB5.ShowDialog();
            TB5.Dispose();
            TB5 = null;

            // Only a Success from the first phase leads to booking; every other code, including
            // rdarcQuoteNewerLineItemMastersMissing, falls to the last else branch, which shows
            // the stored text.
            if (dah_oRDARC == ReturnCodes.Success)
            {
                // Start Booking
                dah_sXMLMessage = "";
                // Reset so that the code read after the dialog comes only from the booking worker.
                dah_oRDARC = ReturnCodes.rdarcFail;
                dah_gQuoteID = oQuote.QuotationID;
                dah_QuoteLastUpdated = oQuote.LastServerUpdate;
                ZALDETIAThreadBox4 TB4 = new ZALDETIAThreadBox4(QuoteManagementResources.Strings.BookingQuote, QuoteManagementResources.Strings.Booking);
                dah_TB = TB4;
                
                // Set in the worker's finally, after
                // PerformThreadedServerClientCommunicationForBook returns or throws, so DoBooking
                // can tell when the shared fields hold their final values.
                System.Threading.ManualResetEvent oBookDone = new System.Threading.ManualResetEvent(false);
                System.Threading.ThreadPool.QueueUserWorkItem(delegate(object oState)
                {
                    try
                    {
                        PerformThreadedServerClientCommunicationForBook(oState);
                    }
                    finally
                    {
                        oBookDone.Set();
                    }
                }, TB4);
                // rc records how the dialog closed; a Cancel here is checked alongside the server
                // code below.
                rc = TB4.ShowDialog();
                // The worker closes the dialog before its finally block ends, so wait for it while
                // still pumping messages for any call it makes into the dialog.
                while (!oBookDone.WaitOne(100, false))
                    Application.DoEvents();
                // Closed only after the wait loop has seen the event signalled, so the worker's
                // Set has already run.
                oBookDone.Close();
                TB4.Dispose();
                TB4 = null;
                // Read only after the event wait, so these are the worker's final values.
                oRDARC = dah_oRDARC;
                string sXMLMessage = dah_sXMLMessage;

                //see if booking succeeded or cancel was clicked.
                if (oRDARC == ReturnCodes.Success && rc != DialogResult.Cancel)
                {
                    //book was successful so parse request server results and update version and timestamp
                    Messages oMessages = new Messages(m_oAppObject.LocalDataAccess, m_oAppObject.ThreadDataAccess, oQuote, m_oAppObject.AppConfig, m_oAppObject.User);
                    
                    ZALDETIA.CommonLibrary.Message aMessage = new ZALDETIA.CommonLibrary.Message();
                    aMessage.MessageText = sXMLMessage;

                    bool bIsBookRequestSuccessful = false;
                    // ProcessMessage applies the server reply to the quote; if it returns false,
                    // no box is shown and the method returns false.
                    bRetValue = oMessages.ProcessMessage(aMessage, ref bIsBookRequestSuccessful);

                    if (bRetValue)
                    {
                        string sTempMessage;
                        // Non-empty display text is the success signal; null or empty text is
                        // handled as a failure in the else branch.
                        sTempMessage = Messages.ProcessMessageDisplay(sXMLMessage);
                        if (sTempMessage != null && sTempMessage.Length > 0)
                        {
                            //we got a successfull book request message

                            //check the user quote number
                            if(!m_oAppObject.User.Manufacturer)
                            { 
                                // Only non-manufacturer users take the user quote number from the
                                // reply, and only when it is non-empty, so an existing number is
                                // kept when the reply has none.
                                QuoteData oData = Messages.FillQuoteData(sXMLMessage);
                                if (oData.UserQuoteNumber != null && oData.UserQuoteNumber.Length > 0)
                                    oQuote.UserQuoteNumber = oData.UserQuoteNumber;
                            }



                            // Success is shown in a timed box counting down from the configured
                            // PendingBookingMessageCountdown, unlike the plain boxes used for
                            // errors.
                            ZALDETIATimedMessageBox.Show(sTempMessage, QuoteManagementResources.Strings.Booking, MessageBoxButtons.OK, ZALDETIATimedButton.Button2, m_oAppObject.AppConfig.PendingBookingMessageCountdown);
                            bRetValue = true;
                        }
                        else
                        {
                            bRetValue = false;
                            string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                            if (sXMLMessage != null && sXMLMessage.Length > 0)
                                sError = Messages.ProcessMessageDisplay(sXMLMessage);
                            ZALDETIABox.Show(sError, oQuote.QuotationName);
                            
                        }
                    }
                    // Disposed whether or not the reply yielded display text.
                    oMessages.Dispose();
                }
                else
                {
                    // A cancel from either the server code or the dialog ends quietly: the method
                    // returns false and shows no message box.
                    if (oRDARC == ReturnCodes.Canceled || rc == DialogResult.Cancel)
                    {
                        bRetValue = false;
                    }
                    else
                    {
                        // The failure text comes from the reply's display text when a reply
                        // arrived; otherwise the generic network error is shown.
                        string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                        if (sXMLMessage != null && sXMLMessage.Length > 0)
                            sError = Messages.ProcessMessageDisplay(sXMLMessage);
                        ZALDETIABox.Show(sError, oQuote.QuotationName);
                        bRetValue = false;
                    }
                }
            }
            else
            {
                // Text written by GetServerInfoThreaded is plain text rather than server XML, so
                // it is shown as is without ProcessMessageDisplay; when there is none, the generic
                // network error is shown.
                string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                if (dah_sXMLMessage != null && dah_sXMLMessage.Length > 0)
                    sError = dah_sXMLMessage;
                ZALDETIABox.Show(sError, oQuote.QuotationName);
                bRetValue = false;

            }
            // Cleared so the instance holds no quote between calls; the event wait above means the
            // booking worker has already finished.
            m_oQuote = null;
            return bRetValue;
        }

        /// <summary>
        /// Booking worker, run on a pool thread with the ZALDETIAThreadBox4 as its state. It drives
        /// the dialog, relays remote progress to it through the progress handlers, and records the
        /// code and reply in dah_oRDARC and dah_sXMLMessage.
        /// </summary>
        private void PerformThreadedServerClientCommunicationForBook(object o)
        {
            // Without a state object or remote access, nothing is sent and the code becomes
            // rdarcFail; this early return also skips the init and terminate delegates.
            if (o == null || m_oAppObject == null || m_oAppObject.RemoteDataAccess == null)
            {
                dah_oRDARC = ReturnCodes.rdarcFail;
                return;
            }

            //Make sure current thread culture is application culture.
            System.Threading.Thread.CurrentThread.CurrentCulture = m_oAppObject.AppConfig.ApplicationCulture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = m_oAppObject.AppConfig.ApplicationCulture;

            IASIProgressCallback4 progressCallback4 = o as IASIProgressCallback4;

            ZALDETIAThreadBox4 tb4 = (ZALDETIAThreadBox4)progressCallback4;

            ZALDETIAThreadBox4.NoParameterDelegate initDelegate = new ZALDETIAThreadBox4.NoParameterDelegate(tb4.InitializeByDelegateOnly);
            ZALDETIAThreadBox4.NoParameterDelegate termDelegate = new ZALDETIAThreadBox4.NoParameterDelegate(tb4.TerminateByDelegateOnly);

            //wait for other thread to get created.
            for (int i = 0; i < 20; i++)
            {
                // Polls at most 20 times at 100 ms, about two seconds; if the dialog's UI still
                // does not exist after that, RunDelegateOnThreadedUI skips the delegate.
                if (progressCallback4.UICreated)
                    break;

                System.Threading.Thread.Sleep(100);
                Application.DoEvents();
            }

            
            RunDelegateOnThreadedUI(tb4, initDelegate, null);

            // Remote progress events are forwarded to this instance's handlers only for the length
            // of the call and are removed in finally, so later remote operations do not drive
            // them.
            m_oAppObject.RemoteDataAccess.ChunkCount += new OnChunkCountHandler(OnChunkCount);
            m_oAppObject.RemoteDataAccess.ChunkMaxCount += new OnChunkMaxCountHandler(OnChunkMaxCount);
            m_oAppObject.RemoteDataAccess.ChunkDisableCancel += new OnChunkDisableCancelHandler(OnChunkDisableCancel);
            m_oAppObject.RemoteDataAccess.SetText += new OnTextUpdatedHandler(OnSetText);
            try
            {

                // Sends the quote with the hash codes from the first phase and the manufacturer
                // flag; the reply text comes back by ref in dah_sXMLMessage.
                dah_oRDARC = m_oAppObject.RemoteDataAccess.DoBooking(m_oQuote, ref dah_sXMLMessage, dah_alHashCodes, m_oAppObject.User.Manufacturer);

            }
            catch
            {
                // Any exception becomes rdarcFail, and dah_sXMLMessage keeps the empty string
                // DoBooking set, or whatever the call wrote before it threw.
                dah_oRDARC = ReturnCodes.rdarcFail;
            }
            finally
            {
                // Removing a new delegate instance works because delegates with the same target
                // and method compare equal.
                m_oAppObject.RemoteDataAccess.ChunkCount -= new OnChunkCountHandler(OnChunkCount);
                m_oAppObject.RemoteDataAccess.ChunkMaxCount -= new OnChunkMaxCountHandler(OnChunkMaxCount);
                m_oAppObject.RemoteDataAccess.ChunkDisableCancel -= new OnChunkDisableCancelHandler(OnChunkDisableCancel);
                m_oAppObject.RemoteDataAccess.SetText -= new OnTextUpdatedHandler(OnSetText);

                // Runs after the unsubscribe, so no further progress events reach the dialog while
                // it terminates.
                RunDelegateOnThreadedUI(tb4, termDelegate, null);
                
                //Added 80567 reset quote's UnitConfigurationSerialize after the upload.
                clsQuotation oQuote = m_oQuote;
                // The quote's serialized unit data is reset after every attempt, including a
                // failed or thrown one.
                if (oQuote != null)
                {
                    oQuote.ResetUnitConfigurationSerialize();
                    oQuote.ResetUnitDrawingSerialize();
                }
            }
        }

        /// <summary>
        /// First-phase worker, run on a pool thread with the ZALDETIAThreadBox5 as its state. It
        /// decides whether booking may go ahead by setting dah_oRDARC, and it fills dah_alHashCodes
        /// or dah_sXMLMessage. Unlike the booking worker, it neither sets the thread culture nor
        /// subscribes to progress events.
        /// </summary>
        private void GetServerInfoThreaded(object o)
        {
            IASIProgressCallback5 progressCallback5 = o as IASIProgressCallback5;

            ZALDETIAThreadBox5 tb5 = (ZALDETIAThreadBox5)progressCallback5;

            ZALDETIAThreadBox5.NoParameterDelegate initDelegate = tb5.InitializeByDelegateOnly;
            ZALDETIAThreadBox5.NoParameterDelegate termDelegate = tb5.TerminateByDelegateOnly;

            //wait for other thread to get created.
            for (int i = 0; i < 20; i++)
            {
                if (progressCallback5.UICreated)
                    break;

                System.Threading.Thread.Sleep(100);
                Application.DoEvents();
            }

            RunDelegateOnThreadedUI(tb5, initDelegate, null);

            try
            {
                // get hash codes for any new line item masters
                if (m_oAppObject.User.Manufacturer)
                {
                    // Manufacturer users skip the timestamp and existence checks and go straight
                    // to fetching hash codes.
                    dah_alHashCodes = new LineItemMasterHashCodeList();
                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes, m_oAppObject.User.MachineID, m_oAppObject.User.UserID, m_oQuote.QuotationID);
                }
                else
                {
                    DateTime ServerQuoteTimeStamp = DateTime.MinValue;

                    ReturnCodes rc = m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(m_oQuote.QuotationID, ref ServerQuoteTimeStamp);
                    if (rc == ReturnCodes.Success)
                    {
                        // When the server copy is newer, for example a server time of 10:05
                        // against a local time of 10:00, the phase succeeds with an empty hash
                        // list and the line item checks are skipped; an equal or older server time
                        // leads to the checks below.
                        if (ServerQuoteTimeStamp > m_oAppObject.LocalDataAccess.GetLastUpdateTime(m_oQuote.QuotationID))
                        {
                            dah_alHashCodes = new LineItemMasterHashCodeList();
                            dah_oRDARC = rc;
                        }
                        else
                        {
                            bool bLineItemMastersExisted = false;

                            //check no longer existing line item masters on the server
                            System.Collections.Generic.List<Guid> alLineItemMasters = m_oQuote.LoadedLineItemMasterIDs;
                            // The server is asked about the IDs already loaded plus those of line
                            // item masters queued for deletion, and an ID already in the list is
                            // not added a second time.
                            foreach (clsLineItemMaster oLineItemMaster in m_oQuote.LineItemMasterListToDelete)
                            {
                                //if the line item master was pulled down when 
                                //calling GetQuote(m_oQuote.QuotationID) then alLineItemMasters will already contain it
                                if (!alLineItemMasters.Contains(oLineItemMaster.LineItemMasterID))
                                {
                                    //add the line item master to be checked for existence on the server
                                    alLineItemMasters.Add(oLineItemMaster.LineItemMasterID);
                                }
                            }

                            //get whether any line masters have been purged off server.
                            rc = m_oAppObject.RemoteDataAccess.ValidLineItemMasterIDS(m_oQuote.QuotationID, alLineItemMasters, out bLineItemMastersExisted);
                            // bLineItemMastersExisted decides between fetching hash codes and
                            // stopping with rdarcQuoteNewerLineItemMastersMissing and its fixed
                            // message.
                            if (rc == ReturnCodes.Success)
                            {
                                if (bLineItemMastersExisted)
                                {
                                    //attempt to get hash codes for any new line item masters
                                    dah_alHashCodes = new LineItemMasterHashCodeList();
                                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes, m_oAppObject.User.MachineID, m_oAppObject.User.UserID, m_oQuote.QuotationID);
                                }
                                else
                                {
                                    dah_oRDARC = ReturnCodes.rdarcQuoteNewerLineItemMastersMissing;
                                    // This is plain text, so DoBooking shows it unchanged in its
                                    // last branch.
                                    dah_sXMLMessage = "This quote is missing line item information.  Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines";
                                }
                            }
                            else
                            {
                                dah_oRDARC = rc;
                                ReturnCodeErrorMessage oErrorMessage = new ReturnCodeErrorMessage(rc);
                                // The resource prefix is followed by the display text for the
                                // failing code.
                                dah_sXMLMessage = QuoteManagementResources.Strings.BookingAttemptFailed + oErrorMessage.DisplayMessage;
                            }
                        }
                    }
                    else
                    {
                        dah_oRDARC = rc;
                        // A failure to read the server timestamp stops the phase with that code
                        // and a fixed resource message.
                        dah_sXMLMessage = QuoteManagementResources.Strings.FailedToGetTimeStamp;
                    }
                }
            }
            catch
            {
                
                // Any exception becomes rdarcFail; dah_sXMLMessage keeps whatever was set, and
                // when that is still empty, DoBooking shows the generic network error.
                dah_oRDARC = ReturnCodes.rdarcFail;
            }
            finally
            {
                // Runs on every exit from the try, so the dialog is terminated after a failure
                // too.
                RunDelegateOnThreadedUI(tb5, termDelegate, null);
            }
        }

        /// <summary>
        /// Runs a delegate on the dialog through its Invoke; it does nothing when the dialog's UI
        /// was never created or the user has canceled. A null options array selects the Invoke call
        /// without arguments.
        /// </summary>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox5 threadedDialog, Delegate inputDelegate, object[] options)
        {
            if (threadedDialog.UICreated == false || threadedDialog.Canceled == true)
                return;

            if (options != null)
            {
                threadedDialog.Invoke(inputDelegate, options);
            }
            else
            {
                threadedDialog.Invoke(inputDelegate);
            }
        }

        /// <summary>
        /// Same as the ZALDETIAThreadBox5 overload, for the booking-phase dialog.
        /// </summary>
        private void RunDelegateOnThreadedUI(ZALDETIAThreadBox4 threadedDialog, Delegate inputDelegate, object[] options)
        {
            if (threadedDialog.UICreated == false || threadedDialog.Canceled == true)
                return;

            if (options != null)
            {
                threadedDialog.Invoke(inputDelegate, options);
            }
            else
            {
                threadedDialog.Invoke(inputDelegate);
            }
        }


        /// <summary>
        /// Reads and writes the package string under a lock on this instance, so calls from
        /// different threads are serialized; the getter returns null until a value has been set.
        /// </summary>
        private string XMLQuotePackage
        {
            get
            {
                string sAnswer = "";
                lock (this)
                {
                    sAnswer = dah_sXMLQuotePackage;
                }
                return sAnswer;
            }
            set
            {
                lock (this)
                {
                    dah_sXMLQuotePackage = value;
                }
            }
        }

	}//end QuoteBook
}//end namespace ZALDETIA.QuoteManagement
