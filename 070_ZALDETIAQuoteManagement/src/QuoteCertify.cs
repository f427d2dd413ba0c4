/*
 * Certifies a quote with the server using the same two background phases as booking. After a check
 * for the certify right, DoCertifyDealer shows a ZALDETIAThreadBox5 while GetServerInfoThreaded
 * decides whether the quote may go up and collects line item master hash codes. On Success it
 * shows a ZALDETIAThreadBox4 while PerformThreadedServerClientCommunicationForCertify sends the
 * certification. The workers and the UI thread share the quote, the result code, the reply text
 * and the hash codes through the m_oQuote and dah_ fields. For a quote without a quote number, the
 * payments are held back from the certification call and put back afterwards, and DoCertifyDealer
 * turns the final code and reply into a message box and a bool.
 */
namespace ZALDETIA.QuoteManagement
{
	using System;
    using System.Windows.Forms;
    using System.Threading;

    using ZALDETIA.ApplicationObject;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.Quotation;
    using ZALDETIA.RemoteDataAccess;
    using ZALDETIA.LocalDataAccess;
    using WeltaRia.DaltaRix;
    using WeltaRia.WebCommon;


    public partial class QuoteCertify
	{
        /// <summary>
        /// Supplies the user, the configuration and the data access used by every step; set once in
        /// the constructor.
        /// </summary>
        private clsApplicationObject m_oAppObject;

        /// <summary>
        /// Quote being certified, read by both workers; set after the security check and cleared to
        /// null before DoCertifyDealer returns.
        /// </summary>
        private clsQuotation m_oQuote;

        /// <summary>
        /// Server XML reply from the certification call, or plain error text from
        /// GetServerInfoThreaded; reset to empty before each phase.
        /// </summary>
        private string dah_sXMLMessage;
        /// <summary>
        /// Set from the quote's QuotationID just before the certification phase starts.
        /// </summary>
        private Guid dah_gQuoteID;
        /// <summary>
        /// Set from the quote's LastServerUpdate at the same point.
        /// </summary>
        private DateTime dah_QuoteLastUpdated = DateTime.MinValue;

        ZALDETIA.CommonLibrary.ZALDETIAThreadBox4 dah_TB;
        /// <summary>
        /// Filled by the first phase and passed to the remote DoCertify call.
        /// </summary>
        private LineItemMasterHashCodeList dah_alHashCodes;
        /// <summary>
        /// Written by the workers and read on the UI thread after each dialog closes; reset to
        /// rdarcFail before the certification phase.
        /// </summary>
        private ReturnCodes dah_oRDARC = ReturnCodes.rdarcFail;
		
		public QuoteCertify(clsApplicationObject AppObject)
		{
			m_oAppObject = AppObject;
		}

        /// <summary>
        /// Public entry point; all the work is in DoCertifyDealer, so the security check and both
        /// phases apply to every call.
        /// </summary>
        public bool DoCertify(clsQuotation oQuote)
        {
            return DoCertifyDealer(oQuote);
        }

        /// <summary>
        /// Certification worker, run on a pool thread with the ZALDETIAThreadBox4 as its state. It
        /// drives the dialog, relays remote progress, and records the code and reply in the shared
        /// fields.
        /// </summary>
        private void PerformThreadedServerClientCommunicationForCertify(object o)
        {
            // Without a state object or remote access, nothing is sent and the code becomes
            // rdarcFail; the init and terminate delegates are skipped.
            if (o == null || m_oAppObject == null || m_oAppObject.RemoteDataAccess == null)
            {
                dah_oRDARC = ReturnCodes.rdarcFail;
                return;
            }

            //Make sure current thread culture is application culture.
            System.Threading.Thread.CurrentThread.CurrentCulture = m_oAppObject.AppConfig.ApplicationCulture;
            // A pool thread does not take on the application's culture by itself, so both cultures
            // are set before any text is produced.
            System.Threading.Thread.CurrentThread.CurrentUICulture = m_oAppObject.AppConfig.ApplicationCulture;

            IASIProgressCallback4 progressCallback4 = o as IASIProgressCallback4;

            ZALDETIAThreadBox4 tb4 = (ZALDETIAThreadBox4)progressCallback4;

            ZALDETIAThreadBox4.NoParameterDelegate initDelegate = new ZALDETIAThreadBox4.NoParameterDelegate(tb4.InitializeByDelegateOnly);
            ZALDETIAThreadBox4.NoParameterDelegate termDelegate = new ZALDETIAThreadBox4.NoParameterDelegate(tb4.TerminateByDelegateOnly);

            //wait for other thread to get created.
            for (int i = 0; i < 20; i++)
            {
                // Polls at most 20 times at 100 ms, about two seconds, before going on whether or
                // not the dialog's UI exists.
                if (progressCallback4.UICreated)
                    break;

                System.Threading.Thread.Sleep(100);
                Application.DoEvents();
            }

            RunDelegateOnThreadedUI(tb4, initDelegate, null);

            // Progress events are forwarded only for the length of the call and are removed in
            // finally.
            m_oAppObject.RemoteDataAccess.ChunkCount += new OnChunkCountHandler(OnChunkCount);
            m_oAppObject.RemoteDataAccess.ChunkMaxCount += new OnChunkMaxCountHandler(OnChunkMaxCount);
            m_oAppObject.RemoteDataAccess.ChunkDisableCancel += new OnChunkDisableCancelHandler(OnChunkDisableCancel);
            m_oAppObject.RemoteDataAccess.SetText += new OnTextUpdatedHandler(OnSetText);
            //temporarily remove user payments on a new quote
            QuotePaymentList tempUserPayments = new QuotePaymentList();
            // DoCertifyDealer clears m_oQuote once the dialog closes, so the finally block uses
            // this copy.
            clsQuotation oQuote = m_oQuote;
            try
            {
                // A quote with no quote number yet is sent without its payments: each payment is
                // moved, first to last, into tempUserPayments, so payments [A, B] leave the quote
                // empty and the list holding [A, B].
                if (String.IsNullOrEmpty(m_oQuote.QuoteNumber))
                {
                    while (m_oQuote.QuotePayments.Count > 0)
                    {
                        tempUserPayments.Add(m_oQuote.QuotePayments[0]);
                        m_oQuote.QuotePayments.RemoveAt(0);
                    }
                }
                // Sends the quote with the first phase's hash codes and the manufacturer flag; the
                // reply comes back by ref in dah_sXMLMessage.
                dah_oRDARC = m_oAppObject.RemoteDataAccess.DoCertify(m_oQuote, ref dah_sXMLMessage, dah_alHashCodes, m_oAppObject.User.Manufacturer);

                if (String.IsNullOrEmpty(m_oQuote.QuoteNumber))
                {
                    //reset user payments on a new quote
                    while (tempUserPayments.Count > 0)
                    {
                        // Payments go back in their original order. If DoCertify throws, the
                        // catch below puts them back.
                        m_oQuote.QuotePayments.Add(tempUserPayments[0]);
                        // Taking index 0 each time appends the held payments after any payments
                        // the quote holds at that moment.
                        tempUserPayments.RemoveAt(0);
                    }
                }
            }
            catch
            {
                // Any exception, including one thrown while moving payments, becomes rdarcFail,
                // and the loop below puts back whatever is still held.
                dah_oRDARC = ReturnCodes.rdarcFail;
                //reset user payments on a new quote
                while (tempUserPayments.Count > 0)
                {
                    m_oQuote.QuotePayments.Add(tempUserPayments[0]);
                    tempUserPayments.RemoveAt(0);
                }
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

                //Added 80567   reset quote's UnitConfigurationSerialize after the Upload.
                if (oQuote != null)
                {
                    // The quote's serialized unit data is reset after every attempt, including a
                    // failed one.
                    oQuote.ResetUnitConfigurationSerialize();
                    oQuote.ResetUnitDrawingSerialize();
                }
            }
        }

 		/// <summary>
 		/// Checks the certify right, then runs both phases and reports the outcome, returning true
 		/// only when the reply was processed and yielded display text. Denied access shows a box
 		/// and returns false without contacting the server.
 		/// </summary>
 		private bool DoCertifyDealer(clsQuotation oQuote)
		{
			bool bRetValue = false;
			DialogResult rc;
			ReturnCodes oRDARC = ReturnCodes.rdarcFail;
			// The right is checked before m_oQuote is set, so on denial no worker runs.
			if (m_oAppObject.User.ValidateSecurity("certify"))
				{
				m_oQuote = oQuote;
				
				// Cleared so that text from an earlier call is not shown if the first phase writes
				// none.
				dah_sXMLMessage = "";

                //attempt to get hash codes for any new line item masters
				ZALDETIAThreadBox5 TB5 = new ZALDETIAThreadBox5(string.Format(QuoteManagementResources.Strings.PackagingQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps), QuoteManagementResources.Strings.Certify);
                // The worker is queued before ShowDialog blocks this thread; results come back
                // through the dah_ fields.
                ThreadPool.QueueUserWorkItem(new WaitCallback(GetServerInfoThreaded), TB5);
				TB5.ShowDialog();
				TB5.Dispose();
				TB5 = null;

				// Only Success proceeds; any other first-phase code goes to the last else branch,
				// which shows the stored text as is.
				if (dah_oRDARC == ReturnCodes.Success)
				{
					// Start Certification
					dah_sXMLMessage = "";
					dah_oRDARC = ReturnCodes.rdarcFail;
					dah_gQuoteID = oQuote.QuotationID;
                    dah_QuoteLastUpdated = oQuote.LastServerUpdate;
					ZALDETIAThreadBox4 TB4 = new ZALDETIAThreadBox4(QuoteManagementResources.Strings.AcquiringCertificateForQuote, QuoteManagementResources.Strings.Certify);
					dah_TB = TB4;
					
					// No completion event is used here, so dah_oRDARC and dah_sXMLMessage are read
					// as soon as ShowDialog returns.
					ThreadPool.QueueUserWorkItem(new WaitCallback(PerformThreadedServerClientCommunicationForCertify), TB4);
					// rc records how the dialog closed; a Cancel is checked alongside the server
					// code below.
					rc = TB4.ShowDialog();
					TB4.Dispose();
					TB4 = null;
                    oRDARC = dah_oRDARC;
					string sXMLMessage = dah_sXMLMessage;

					//see if certification succeeded or cancel was clicked.
					if (oRDARC == ReturnCodes.Success && rc != DialogResult.Cancel)
					{
						//Certification was successful so parse request server results and update version and timestamp
						Messages oMessages = new Messages(m_oAppObject.LocalDataAccess, m_oAppObject.ThreadDataAccess, oQuote, m_oAppObject.AppConfig, m_oAppObject.User);
						
						ZALDETIA.CommonLibrary.Message aMessage = new ZALDETIA.CommonLibrary.Message();
						aMessage.MessageText = sXMLMessage;

                        bool bIsCertificationRequestSuccessful = false;
                        // ProcessMessage applies the server reply to the quote; if it returns
                        // false, no box is shown and the result stays false.
                        bRetValue = oMessages.ProcessMessage(aMessage, ref bIsCertificationRequestSuccessful);

						if (bRetValue)
						{
							string sTempMessage;
							// Non-empty display text marks success; null or empty text is handled
							// as a failure.
							sTempMessage = Messages.ProcessMessageDisplay(sXMLMessage);
							if (sTempMessage != null && sTempMessage.Length > 0)
							{
                                //we got a successfull certification request message

                                //check the user quote number
                                if (!m_oAppObject.User.Manufacturer)
                                { 
                                    // Non-manufacturer users take the user quote number from the
                                    // reply only when it is non-empty.
                                    QuoteData oData = Messages.FillQuoteData(sXMLMessage);
                                    if (oData.UserQuoteNumber != null && oData.UserQuoteNumber.Length > 0)
                                        oQuote.UserQuoteNumber = oData.UserQuoteNumber;
                                }

                                // Unlike booking, success is reported in a plain box rather than a
                                // timed one.
                                ZALDETIABox.Show(sTempMessage, QuoteManagementResources.Strings.Certify);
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
					    // A cancel from either the server code or the dialog returns false with no
					    // message box.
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
					// First-phase text is plain text rather than server XML, so it is shown
					// without ProcessMessageDisplay.
					string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
					if (dah_sXMLMessage != null && dah_sXMLMessage.Length > 0)
						sError = dah_sXMLMessage;
					ZALDETIABox.Show(sError, oQuote.QuotationName);
					bRetValue = false;

				}
			}
			else
			{
				// The same resource string serves as both the text and the title.
				ZALDETIABox.Show(QuoteManagementResources.Strings.AccessDenied, QuoteManagementResources.Strings.AccessDenied, MessageBoxButtons.OK);
			}
            // Reached on every path, including access denied, so no quote reference remains
            // between calls.
            m_oQuote = null;
            return bRetValue;
			
		}
      
        /// <summary>
        /// First-phase worker for certification; it makes the same checks as the booking one, and
        /// only the failure prefix at the ReturnCodeErrorMessage step differs.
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
                        // A server time newer than the local one, such as 10:05 against 10:00,
                        // gives Success with an empty hash list; an equal or older server time
                        // leads to the existence checks.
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
                            // IDs of line item masters queued for deletion are added to the loaded
                            // IDs unless already present, and the whole list is checked on the
                            // server.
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
                            if (rc == ReturnCodes.Success)
                            {
                                // bLineItemMastersExisted decides between fetching hash codes and
                                // stopping with rdarcQuoteNewerLineItemMastersMissing and its
                                // fixed message.
                                if (bLineItemMastersExisted)
                                {
                                    //attempt to get hash codes for any new line item masters
                                    dah_alHashCodes = new LineItemMasterHashCodeList();
                                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes, m_oAppObject.User.MachineID, m_oAppObject.User.UserID, m_oQuote.QuotationID);
                                }
                                else
                                {
                                    dah_oRDARC = ReturnCodes.rdarcQuoteNewerLineItemMastersMissing;
                                    // This is plain text, so DoCertifyDealer shows it unchanged in
                                    // its last branch.
                                    dah_sXMLMessage = "This quote is missing line item information.  Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines";
                                }
                            }
                            else
                            {
                                dah_oRDARC = rc;
                                ReturnCodeErrorMessage oErrorMessage = new ReturnCodeErrorMessage(rc);
                                // CertificationAttemptFailed is followed by the display text for
                                // the failing code.
                                dah_sXMLMessage = QuoteManagementResources.Strings.CertificationAttemptFailed + oErrorMessage.DisplayMessage;
                            }
                        }
                    }
                    else
                    {
                        dah_oRDARC = rc;
                        // A failure to read the server timestamp stops the phase with that code
                        // and a fixed message.
                        dah_sXMLMessage = QuoteManagementResources.Strings.FailedToGetTimeStamp;
                    }
                }
            }
            catch
            {

                // Any exception becomes rdarcFail; when dah_sXMLMessage is still empty, the
                // generic network error is shown.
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
        /// Runs a delegate on the dialog through its Invoke, skipping it when the dialog's UI was
        /// never created or the user has canceled; a null options array selects the Invoke call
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
        /// Same as the ZALDETIAThreadBox5 overload, for the certification dialog.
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
    }
}
