using System;
using System.Threading;
using System.Windows.Forms;

using ZALDETIA.ApplicationObject;
using WeltaRia.DaltaRix;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;

namespace ZALDETIA.QuoteManagement
{
	public partial class QuoteLeadTime
	{
		/// <summary>
		/// When true, error and access-denied messages are not shown; a successful lead-time answer
		/// is still shown.
		/// </summary>
		private Boolean fSilent;
		private clsApplicationObject m_oAppObject;

		private clsQuotation m_oQuote = null;

		/// <summary>
		/// The dah_ fields pass input and results between the UI thread and the pool threads; each
		/// dialog is shown only after its worker is queued, and the fields are read after
		/// ShowDialog returns.
		/// </summary>
		private ZALDETIAThreadBox4 dah_TB;
		private string	dah_sXMLMessage;
		private ReturnCodes dah_oRDARC;
		private Guid dah_gQuoteID;
		/// <summary>
		/// Assigned from the quote before the lead-time request.
		/// </summary>
		private DateTime dah_QuoteLastUpdated = DateTime.MinValue;

		/// <summary>
		/// Filled by GetServerInfoThreaded and sent with the lead-time request; it is not replaced
		/// when that step fails.
		/// </summary>
		private LineItemMasterHashCodeList dah_alHashCodes;

		public QuoteLeadTime ( clsApplicationObject appObject, bool silent )
		{
			this.fSilent = silent;
			m_oAppObject = appObject;
		}

		/// <summary>
		/// Runs on a pool thread: sends the lead-time request and stores the return code and server
		/// XML in dah_oRDARC and dah_sXMLMessage.
		/// </summary>
		void PerformThreadedServerClientCommunicationForLeadTime ( object o )
		{
			IASIProgressCallback4 asyncCallback = o as IASIProgressCallback4;
			ZALDETIAThreadBox4 oBox = (ZALDETIAThreadBox4)asyncCallback;
			clsQuotation oQuote = m_oQuote;

			ZALDETIAThreadBox4.NoParameterDelegate asyncInitDelegate = new ZALDETIAThreadBox4.NoParameterDelegate ( oBox.InitializeByDelegateOnly );
			ZALDETIAThreadBox4.NoParameterDelegate asyncTermDelegate = new ZALDETIAThreadBox4.NoParameterDelegate ( oBox.TerminateByDelegateOnly );

			// Pool threads do not take the application culture, so it is set here for text and
			// formatting done on this thread.
			Thread.CurrentThread.CurrentCulture = m_oAppObject.AppConfig.ApplicationCulture;
			Thread.CurrentThread.CurrentUICulture = m_oAppObject.AppConfig.ApplicationCulture;

			//Hack but required -> wait here until the UI has been created
			for ( int i = 0; i < 20; i++ )
			{
				if ( asyncCallback.UICreated )
					break;

				Thread.Sleep ( 100 );
				System.Windows.Forms.Application.DoEvents ();
			}

			//Make the callback object display the dialog
			RunDelegateOnThreadedUI ( oBox, asyncInitDelegate, null );

			//Hook up to server events
			m_oAppObject.RemoteDataAccess.ChunkCount += new OnChunkCountHandler ( OnChunkCount );
			// These handlers are attached only for the duration of this request and removed in the
			// finally block, so progress events from later calls do not reach this object.
			m_oAppObject.RemoteDataAccess.ChunkMaxCount += new OnChunkMaxCountHandler ( OnChunkMaxCount );
			m_oAppObject.RemoteDataAccess.ChunkDisableCancel += new OnChunkDisableCancelHandler ( OnChunkDisableCancel );
			m_oAppObject.RemoteDataAccess.SetText += new OnTextUpdatedHandler ( OnSetText );

			try
			{
				// dah_sXMLMessage receives the server's answer; it is cleared by the caller before
				// each request.
				dah_oRDARC = m_oAppObject.RemoteDataAccess.DoLeadTime ( oQuote, ref dah_sXMLMessage, dah_alHashCodes );
			}
			catch
			{
				//Something wrong at the server happened
				dah_oRDARC = ReturnCodes.ERR_GENERAL;
			}
			finally
			{
				// Removal with a new delegate instance still works because delegates with the same
				// target and method compare equal.
				m_oAppObject.RemoteDataAccess.ChunkCount -= new OnChunkCountHandler ( OnChunkCount );
				m_oAppObject.RemoteDataAccess.ChunkMaxCount -= new OnChunkMaxCountHandler ( OnChunkMaxCount );
				m_oAppObject.RemoteDataAccess.ChunkDisableCancel -= new OnChunkDisableCancelHandler ( OnChunkDisableCancel );
				m_oAppObject.RemoteDataAccess.SetText -= new OnTextUpdatedHandler ( OnSetText );

				// Closes the dialog so ShowDialog in DoLeadTime returns; skipped if the user
				// already canceled it.
				RunDelegateOnThreadedUI ( oBox, asyncTermDelegate, null );

				// Runs after every attempt, successful or not.
				if ( oQuote != null )
				{
					oQuote.ResetUnitConfigurationSerialize();
					oQuote.ResetUnitDrawingSerialize();
				}
			}
		}

        /// <summary>
        /// Because the package may not have downloaded the latest quote or from another location, there may be differences between the LineItemMaster Ids
        /// So if we can't download all the LineItemMasters, we do a little bit extra work to find which LineItemMasters are available on this local
        /// 
        /// If we use use the Guid of a LineItemMaster that is not on this machine, it will cause a list of somewhat obscure errors so there's a lot of effort
        /// to prevent this case
        /// </summary>
		public bool DoLeadTime ( clsQuotation oQuote, string sXMLSecurity )
		{
			// Only a displayed successful answer sets this to true.
			bool retVal = false;

			// Without the "leadtime" right nothing is requested, and a message is shown unless
			// silent.
			if ( UserSecurityParser.ValidateSecurity ( sXMLSecurity, "leadtime" ) )
			{
				m_oQuote = oQuote;

				this.dah_sXMLMessage = "";

				//First, get the Quote's last update time stamp
				//While doing this, the dialog will show for the user

				ZALDETIAThreadBox5 tb3 = new ZALDETIAThreadBox5 ( string.Format ( QuoteManagementResources.Strings.PackagingQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps ), QuoteManagementResources.Strings.LeadTime );

				// The first dialog covers gathering the update time and the product checksums; its
				// result lands in dah_oRDARC and dah_alHashCodes.
				dah_oRDARC = ReturnCodes.ERR_GENERAL;
				ThreadPool.QueueUserWorkItem ( new WaitCallback ( this.GetServerInfoThreaded ), tb3 );
				tb3.ShowDialog ();
				tb3.Dispose ();
				tb3 = null;

                // ERR_MISSING_LINEITEM_MASTER_INFO and other failures from the first step end here
                // with the message left in dah_sXMLMessage.
                if (this.dah_oRDARC == ReturnCodes.Success)
                {
                    //If we are an end user.
                    //Now will get the hash codes
                    //the user will not see this dialog

                    //If we are the manufacturer, we already have the hash codes. We can jump right to the process
                    //  done on the client.

                    //If we are an end user, we of course we also need to get the hashcodes from the server
                    // and then continue with the processing on the client

                    //The name of the package is this client's quote id
                    //It doesn't matter right now
                    oQuote.QuotationID.ToString();

                    this.dah_sXMLMessage = "";
                    // Preset to failure so a worker that never stores a result is not read as
                    // success.
                    dah_oRDARC = ReturnCodes.ERR_GENERAL;
                    this.dah_gQuoteID = oQuote.QuotationID;
                    this.dah_QuoteLastUpdated = oQuote.LastServerUpdate;


                    //Get the hash codes
                    ZALDETIAThreadBox4 oBox = new ZALDETIAThreadBox4(QuoteManagementResources.Strings.SendingRequestForLeadTime, QuoteManagementResources.Strings.LeadTime);
                    // The request cannot be canceled from this dialog; result can still be Cancel
                    // if the dialog is closed another way.
                    oBox.CancelButtonVisible = false;
                    this.dah_TB = oBox;
                    ThreadPool.QueueUserWorkItem(new WaitCallback(this.PerformThreadedServerClientCommunicationForLeadTime), oBox);
                    DialogResult result = oBox.ShowDialog();
                    oBox.Dispose(); oBox = null;

                    //Get the info from the dialog
                    ReturnCodes oRDARC = this.dah_oRDARC;
                    string xmlMessage = this.dah_sXMLMessage;

                    //Process the return codes
                    if (oRDARC == ReturnCodes.Success)
                    {
                        //Display and possibly save down the message
                        string sMessage = Messages.ProcessMessageDisplay(xmlMessage);
                        // An empty display text after Success is treated as an error, not as a
                        // lead time.
                        if (sMessage != null && sMessage.Length > 0)
                        {
                            //When saving the package, the quote may have been locked by someone else before it got a chance to send. Check for this update
                            QuoteData oQD = Messages.FillQuoteData(xmlMessage);
                            // Only a non-empty quote number from the server replaces the local
                            // one.
                            if (oQD.UserQuoteNumber != null && oQD.UserQuoteNumber.Length > 0)
                                oQuote.UserQuoteNumber = oQD.UserQuoteNumber;

                            ZALDETIABox.Show(sMessage, QuoteManagementResources.Strings.LeadTime);
                            retVal = true;

                        }
                        else
                        {
                            string sDefaultError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                            if (xmlMessage != null && xmlMessage.Length > 0)
                                sDefaultError = Messages.ProcessMessageDisplay(xmlMessage);

                            // This error is shown even when fSilent is set.
                            ZALDETIABox.Show(sDefaultError, oQuote.QuotationName);
                        }
                    }
                    else if (oRDARC == ReturnCodes.Canceled || result == DialogResult.Cancel)
                    {
                        retVal = false;
                    }
                    else
                    {
                        if (!fSilent)
                        {
                            string sDefaultError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                            if (xmlMessage != null && xmlMessage.Length > 0)
                                sDefaultError = Messages.ProcessMessageDisplay(xmlMessage);

                            ZALDETIABox.Show(sDefaultError, oQuote.QuotationName);
                        }
                        retVal = false;
                    }

                }
                else //Problem getting the last updated time
                {
                    // Here dah_sXMLMessage is shown as is, not parsed as server XML, because the
                    // first step stores plain text in it.
                    if (!fSilent)
                    {
                        string sDefaultError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
                        if (dah_sXMLMessage != null && dah_sXMLMessage.Length > 0)
                            sDefaultError = dah_sXMLMessage;

                        ZALDETIABox.Show(sDefaultError, oQuote.QuotationName);
                    }
                    retVal = false;
                }
			} //validateSecurity
			else
			{
				if ( !fSilent )
				{
					ZALDETIABox.Show ( QuoteManagementResources.Strings.AccessDenied, QuoteManagementResources.Strings.AccessDenied, MessageBoxButtons.OK );
				}
			}

			// The quote reference is released so this object does not keep it after the call.
			m_oQuote = null;

			return retVal;
		}

        /// <summary>
        /// Runs on a pool thread behind the first dialog; sets dah_oRDARC, dah_alHashCodes and, on
        /// some failures, dah_sXMLMessage.
        /// </summary>
        void GetServerInfoThreaded(object o)
        {
            IASIProgressCallback5 asyncCallback = o as IASIProgressCallback5;
            ZALDETIAThreadBox5 oBox = (ZALDETIAThreadBox5)asyncCallback;

            ZALDETIAThreadBox5.NoParameterDelegate asyncInitDelegate = new ZALDETIAThreadBox5.NoParameterDelegate(oBox.InitializeByDelegateOnly);
            ZALDETIAThreadBox5.NoParameterDelegate asyncTermDelegate = new ZALDETIAThreadBox5.NoParameterDelegate(oBox.TerminateByDelegateOnly);

            //Hack but required -> wait here until the UI has been created
            for (int i = 0; i < 20; i++)
            {
                if (asyncCallback.UICreated)
                    break;

                Thread.Sleep(100);
                System.Windows.Forms.Application.DoEvents();
            }

            //Make the callback object display the dialog
            RunDelegateOnThreadedUI(oBox, asyncInitDelegate, null);
            try
            {
                // Manufacturers fetch the checksums without the time stamp and ID checks.
                if (m_oAppObject.User.Manufacturer)
                {
                    dah_alHashCodes = new LineItemMasterHashCodeList();

                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes,
                                                                                m_oAppObject.User.MachineID,
                                                                                m_oAppObject.User.UserID,
                                                                                m_oQuote.QuotationID);
                }
                else
                {
                    //first, can we even download this quote as lead time, if the time stamps are different, we cant.

                    DateTime oServerLastUpdatedTimeStamp = DateTime.MinValue;
                    ReturnCodes retLastUpdatedRC = m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(m_oQuote.QuotationID, ref oServerLastUpdatedTimeStamp);
                    if (retLastUpdatedRC == ReturnCodes.Success)
                    {
                        // If the server copy is newer than the local one, an empty checksum list
                        // is sent with Success instead of fetching checksums.
                        if (oServerLastUpdatedTimeStamp > m_oAppObject.LocalDataAccess.GetLastUpdateTime(m_oQuote.QuotationID))
                        {
                            //Quote is potentially out of date
                            dah_alHashCodes = new LineItemMasterHashCodeList();
                            dah_oRDARC = retLastUpdatedRC;
                        }
                        else
                        {

                            //Ensure that all of the LineItemMastersIDs that the quote expects actually are on the server
                            //If we are unable to call DoGetHashCodes, the guids that we have may cause a failure on the Package/Lead Time due to a lack
                            //of productDB on the server.

                            //allow invalidated line item masters to fall through
                            //if we do not the server can return a LineItemMaster Guids that do not exist on the server but only on the end users
                            //when that happens, we eventually get an error because the two databases do not match

                            bool oNeedsDownload = false;

                            //Since we come here when there are no changes on the server, if there are differences between the packager and the enduser
                            //it means that each of them have a different version of the quote with differing LineItemMasterIDs.
                            //This is because the server's version was updated without downloading it (I think)

                            var ids = m_oQuote.LoadedLineItemMasterIDs;
                            // IDs of masters marked for deletion are added, skipping duplicates,
                            // so the server checks them as well.
                            foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasterListToDelete)
                            {
                                if (!ids.Contains(lineItemMaster.LineItemMasterID))
                                    ids.Add(lineItemMaster.LineItemMasterID);
                            }
                            // oNeedsDownload stays false if the server does not set it, which ends
                            // in the missing-line-item error below.
                            retLastUpdatedRC = m_oAppObject.RemoteDataAccess.ValidLineItemMasterIDS(m_oQuote.QuotationID, ids, out oNeedsDownload);
                            if (retLastUpdatedRC == ReturnCodes.Success)
                            {
                                if (oNeedsDownload)
                                {
                                    dah_alHashCodes = new LineItemMasterHashCodeList();

                                    dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes,
                                                                                m_oAppObject.User.MachineID,
                                                                                m_oAppObject.User.UserID,
                                                                                m_oQuote.QuotationID);
                                }
                                else
                                {
                                    // The displayed text names a fixed menu path; keep it in line
                                    // with the project tree menu.
                                    dah_oRDARC = ReturnCodes.ERR_MISSING_LINEITEM_MASTER_INFO;
                                    dah_sXMLMessage = "This quote is missing line item information.  Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines";
                                }
                            }
                            else
                            {
                                //problem while trying to see if updates are required
                                dah_oRDARC = retLastUpdatedRC;
                                ReturnCodeErrorMessage errorMessage = new ReturnCodeErrorMessage(retLastUpdatedRC);

                                dah_sXMLMessage = QuoteManagementResources.Strings.LeadTimeGenerationFailed + errorMessage.DisplayMessage;
                            }
                        }
                    }
                    else
                    {
                        //on failure, abort the message
                        dah_oRDARC = retLastUpdatedRC;
                        dah_sXMLMessage = QuoteManagementResources.Strings.FailedToGetLastUpdTimeStamp;
                    }
                }
            }
            catch
            {
                // Any exception fails the step; a message already stored in dah_sXMLMessage is
                // kept.
                dah_oRDARC = ReturnCodes.ERR_GENERAL;
            }
            finally
            {
                // Closes the dialog so ShowDialog in DoLeadTime returns.
                RunDelegateOnThreadedUI(oBox, asyncTermDelegate, null);
            }
        }
        /// <summary>
        /// Invokes the delegate on the dialog's UI thread. It does nothing if the dialog never
        /// appeared within the wait or was canceled, since the dialog is then already closed.
        /// </summary>
        void RunDelegateOnThreadedUI(ZALDETIAThreadBox5 threadedDialog, Delegate inputDelegate, object[] options)
        {
            //If the dialog is canceled, do nothing
            //If the dialog is not terminated by the threaded , do nothing = it means the work is done by the background thread

            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                    threadedDialog.Invoke(inputDelegate, options);
                else
                    threadedDialog.Invoke(inputDelegate);
            }
        }
        /// <summary>
        /// Same as the overload above, for the ZALDETIAThreadBox4 dialog used by the lead-time
        /// request.
        /// </summary>
        void RunDelegateOnThreadedUI(ZALDETIAThreadBox4 threadedDialog, Delegate inputDelegate, object[] options)
        {
            //If the dialog is canceled, do nothing
            //If the dialog is not terminated by the threaded , do nothing = it means the work is done by the background thread

            if (threadedDialog.UICreated && !threadedDialog.Canceled)
            {
                if (options != null)
                    threadedDialog.Invoke(inputDelegate, options);
                else
                    threadedDialog.Invoke(inputDelegate);
            }
        }
    }
}
