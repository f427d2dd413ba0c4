using System;
using System.Threading;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.PerformanceData;
using WeltaRia.DaltaRix;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess;
using System.Windows.Forms;
using System.Collections.Generic;

namespace ZALDETIA.QuoteManagement
{
	public partial class QuoteOrder
	{
		#region Member Variables
		/// <summary>
		/// This is a reference to the global application object.
		/// </summary>
		private clsApplicationObject m_oAppObject;
		private clsQuotation m_oQuote;

		private string dah_sXMLMessage;
		private Guid dah_gQuoteID;
		private ZALDETIAThreadBox4 dah_TB;
		private DateTime dah_QuoteLastUpdated = DateTime.MinValue;
		private ReturnCodes dah_oRDARC = ReturnCodes.BusinessLogicFailed;

		private LineItemMasterHashCodeList dah_alHashCodes;
		#endregion

		/// <summary>
		/// This clause allows for the instantiation of this class for business logic only purposes.  
		/// This does NOT support the submission of Quotes over the server only the ability to create an Order Acknowledgement.
		/// </summary>
		/// <param name="oAppObject"></param>
		public QuoteOrder(clsApplicationObject oAppObject)
		{
			m_oAppObject = oAppObject;
		}

		#region Thread helper actions
		private void DoPerformThreadedServerClientCommunicationForOrder()
		{
			if (m_oAppObject == null || m_oAppObject.RemoteDataAccess == null)
			{
				dah_oRDARC = ReturnCodes.BusinessLogicFailed;
				return;
			}

			// apply the culture only to the thread
			System.Threading.Thread.CurrentThread.CurrentCulture = m_oAppObject.AppConfig.ApplicationCulture;
			System.Threading.Thread.CurrentThread.CurrentUICulture = m_oAppObject.AppConfig.ApplicationCulture;
			QuotePaymentList oQuotePaymentList = new QuotePaymentList();
			try
			{
				// for a new quote, do not try and send payments
				if (string.IsNullOrEmpty(m_oQuote.QuoteNumber))
				{
					// move any payments to a temporary list of payments
					while (m_oQuote.QuotePayments.Count > 0)
					{
						oQuotePaymentList.Add(m_oQuote.QuotePayments[0]);
						m_oQuote.QuotePayments.RemoveAt(0);
					}
				}

				// For a quote with no QuoteNumber the payments are held aside so DoOrder sends the
				// quote without them; the loop above empties QuotePayments and the one below
				// restores them in the same order. If DoOrder throws, the catch restores them.
				dah_oRDARC = m_oAppObject.RemoteDataAccess.DoOrder(m_oQuote, ref dah_sXMLMessage, dah_alHashCodes, Guid.Empty, m_oAppObject.User.Manufacturer);

				if (string.IsNullOrEmpty(m_oQuote.QuoteNumber))
				{
					// move payments back
					while (oQuotePaymentList.Count > 0)
					{
						m_oQuote.QuotePayments.Add(oQuotePaymentList[0]);
						oQuotePaymentList.RemoveAt(0);
					}
				}
			}
			catch
			{
				dah_oRDARC = ReturnCodes.BusinessLogicFailed;
				// move payments back
				while (oQuotePaymentList.Count > 0)
				{
					m_oQuote.QuotePayments.Add(oQuotePaymentList[0]);
					oQuotePaymentList.RemoveAt(0);
				}
			}
			finally
			{
				// The serialization caches are reset whether or not the order succeeded.
				if (m_oQuote != null)
				{
					m_oQuote.ResetUnitConfigurationSerialize();
					m_oQuote.ResetUnitDrawingSerialize();
				}
			}
		}

		#endregion

		#region Order a quote

		public bool DoOrderWithUI(clsQuotation oQuote)
		{
			string strReturnMessage;
			string strReturnCaption;
			int? iCountdown;
			bool blnOrder = DoOrder(oQuote, false, out strReturnMessage, out strReturnCaption, out iCountdown);

			if (!string.IsNullOrEmpty(strReturnMessage))
			{
				if (iCountdown.HasValue)
				{
					ZALDETIATimedMessageBox.Show(strReturnMessage, strReturnCaption, MessageBoxButtons.OK, ZALDETIATimedButton.OK, iCountdown.Value);
				}
				else
				{
					ZALDETIABox.Show(strReturnMessage, strReturnCaption, MessageBoxButtons.OK);
				}
			}
			return blnOrder;
		}

		/// <summary>
		/// Returns true only when the server reply was processed and produced display text; the
		/// message, caption and countdown are returned for the caller to show, and are empty on
		/// silent success or user cancel.
		/// </summary>
		public bool DoOrder(clsQuotation oQuote, bool NoUI, out string ReturnMessage, out string ReturnCaption, out int? ReturnCountdown)
		{
			ReturnMessage = string.Empty;
			ReturnCaption = string.Empty;
			ReturnCountdown = null;

			string strCaption = QuoteManagementResources.Strings.PlacingOrderForQuote;
			string strLogTo = QuoteManagementResources.Strings.Order;

			bool blnDisplayOrderReturnMessage = true;

			if (oQuote.Cancled == CanceledStatus.True)
			{
				strCaption = QuoteManagementResources.Strings.CancelingQuote;
				strLogTo = QuoteManagementResources.Strings.Cancel;
			}
			else if (oQuote.ChildType == ChildQuoteTypes.Return)
			{
				strCaption = QuoteManagementResources.Strings.SubmittingTheReturn;
				strLogTo = QuoteManagementResources.Strings.Return;
				blnDisplayOrderReturnMessage = false;
			}
			else if (oQuote.ChildType == ChildQuoteTypes.Credit)
			{
				strCaption = QuoteManagementResources.Strings.SubmittingTheCredit;
				strLogTo = QuoteManagementResources.Strings.Credit;
				blnDisplayOrderReturnMessage = false;
			}

			bool blnSucceeded = false;
			ReturnCodes oOrderResult = ReturnCodes.BusinessLogicFailed;

			// Without the "order" right nothing is sent and the method returns false with an
			// Access Denied message.
			if (m_oAppObject.User.ValidateSecurity("order"))
			{
				m_oQuote = oQuote;
				dah_sXMLMessage = "";
				string sOutput;

				if (NoUI)
				{
					// With NoUI the validation and order steps run synchronously on the calling
					// thread, and no dialogs are created.
					DoBizLogicGetServerInfoThreaded();
				}
				else
				{
					ZALDETIAThreadBox5 oThreadedDialogQuery = new ZALDETIAThreadBox5(string.Format(
						QuoteManagementResources.Strings.PackagingQuote, m_oAppObject.AppConfig.SystemNameRetailQuoteSingularCaps), strLogTo);

					// Query the server in another thread while the dialog is shown
					ThreadPool.QueueUserWorkItem(GetServerInfoThreaded, oThreadedDialogQuery);
					oThreadedDialogQuery.ShowDialog();
					oThreadedDialogQuery.Dispose();
					oThreadedDialogQuery = null;
				}

				// The validation step leaves Success in dah_oRDARC only when line items are
				// current or hash codes were fetched; it is reset to BusinessLogicFailed here so a
				// stale Success cannot survive if the order thread never writes a result.
				if (dah_oRDARC == ReturnCodes.Success)
				{
					dah_sXMLMessage = "";
					dah_oRDARC = ReturnCodes.BusinessLogicFailed;

					// Captured from the quote before the order call so they reflect the state that
					// was submitted.
					dah_gQuoteID = oQuote.QuotationID;
					dah_QuoteLastUpdated = oQuote.LastServerUpdate;

					DialogResult oDR;
					DateTime dNow = DateTime.Now;

					if (NoUI)
					{
						DoPerformThreadedServerClientCommunicationForOrder();
						oDR = DialogResult.OK;
					}
					else
					{
						ZALDETIAThreadBox4 oThreadedDialogBoxOrderComm = new ZALDETIAThreadBox4(strCaption, strLogTo);
						dah_TB = oThreadedDialogBoxOrderComm;

						ThreadPool.QueueUserWorkItem(PerformThreadedServerClientCommunicationForOrder, oThreadedDialogBoxOrderComm);
						oDR = oThreadedDialogBoxOrderComm.ShowDialog();
						oThreadedDialogBoxOrderComm.Dispose();
						oThreadedDialogBoxOrderComm = null;
					}

					oOrderResult = dah_oRDARC;
					sOutput = dah_sXMLMessage;

					// Order
					if (AddPerformanceDataStatic.AddPerformanceDataObject != null)
					{
						AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordTimed(dNow, DateTime.Now, TimedInfoOperation.OrderConfigsInQuote, false, ConfiguratorTypes.NoConfigurator, false);
					}

					// Interpret the resulting message.
					if (oOrderResult == ReturnCodes.Success && oDR != DialogResult.Cancel)
					{
						Messages messageObj = new Messages(m_oAppObject.LocalDataAccess, m_oAppObject.ThreadDataAccess, oQuote, m_oAppObject.AppConfig, m_oAppObject.User);
                        ZALDETIA.CommonLibrary.Message msg = new ZALDETIA.CommonLibrary.Message();
						msg.MessageText = sOutput;
                        bool boolPersist = false;
						// ProcessMessage decides success; a success with an empty display string
						// is still treated as a failure below.
						blnSucceeded = messageObj.ProcessMessage(msg, ref boolPersist);
						
						if (blnSucceeded == true)
						{
							string strDisplay = Messages.ProcessMessageDisplay(sOutput);
							if (strDisplay != null && strDisplay.Length > 0)
							{
								// Not manufacturer
								if (m_oAppObject.User.Manufacturer == false)
								{
									// Only non-manufacturer users without a user quote number take
									// one from the reply; an existing number is never overwritten.
									if (oQuote.UserQuoteNumber == null || oQuote.UserQuoteNumber == string.Empty)
									{
										// there is no quote number so see if an order id returns one
										QuoteData quoteData = Messages.FillQuoteData(sOutput);
										if (quoteData.UserQuoteNumber != null && quoteData.UserQuoteNumber.Length > 0)
										{
											oQuote.UserQuoteNumber = quoteData.UserQuoteNumber;
										}
									}
								}
								// Show the message
								if (blnDisplayOrderReturnMessage)
								{
									ReturnMessage = strDisplay;
									// A countdown value makes DoOrderWithUI show a timed box
									// instead of a plain one.
									ReturnCountdown = m_oAppObject.AppConfig.OrderAckMessageCountdown;
									ReturnCaption = strLogTo;
								}

								blnSucceeded = true;
							}
							else
							{
								blnSucceeded = false;

								string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;

								if (sOutput != null && sOutput.Length > 0)
								{
									sError = Messages.ProcessMessageDisplay(sOutput);
								}

								ReturnMessage = sError;
								ReturnCaption = oQuote.QuotationName;
							}
						}
						else
						{
							string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;

							if (sOutput != null && sOutput.Length > 0)
							{
								sError = Messages.ProcessMessageDisplay(sOutput);
							}

							ReturnMessage = sError;
							ReturnCaption = oQuote.QuotationName;
						}
						//Free up resources.
						messageObj.Dispose();
					}
					else if (oOrderResult == ReturnCodes.Canceled || oDR == DialogResult.Cancel)
					{
						blnSucceeded = false;
					}
					else
					{
						string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;

						if (sOutput != null && sOutput.Length > 0)
						{
							sError = Messages.ProcessMessageDisplay(sOutput);
						}

						ReturnMessage = sError;
						ReturnCaption = oQuote.QuotationName;
						blnSucceeded = false;
					}

				}
				else
				{
					// This branch carries the message set by the validation step, such as the
					// missing line item text, shown as it stands rather than passed through
					// ProcessMessageDisplay.
					string sError = QuoteManagementResources.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
					if (dah_sXMLMessage != null && dah_sXMLMessage.Length > 0)
					{
						sError = dah_sXMLMessage;
					}
					ReturnMessage = sError;
					ReturnCaption = oQuote.QuotationName;
					blnSucceeded = false;
				}
			}
			else
			{
				ReturnMessage = QuoteManagementResources.Strings.AccessDenied;
				ReturnCaption = QuoteManagementResources.Strings.AccessDenied;
			}

			// m_oQuote is cleared on every exit path so the instance holds no quote between calls;
			// DoOrder is not reentrant because all dah_ fields are shared.
			m_oQuote = null;
			return blnSucceeded;
		}

		private void PerformThreadedServerClientCommunicationForOrder(object o)
		{
			if (o == null || m_oAppObject == null || m_oAppObject.RemoteDataAccess == null)
			{
				dah_oRDARC = ReturnCodes.BusinessLogicFailed;
				return;
			}

			IASIProgressCallback4 oCallback = o as IASIProgressCallback4;
			ZALDETIAThreadBox4 oThreadBox = (ZALDETIAThreadBox4)oCallback;

			ZALDETIAThreadBox4.NoParameterDelegate oInitialize =
				new ZALDETIAThreadBox4.NoParameterDelegate(oThreadBox.InitializeByDelegateOnly);
			ZALDETIAThreadBox4.NoParameterDelegate oTerminate =
				new ZALDETIAThreadBox4.NoParameterDelegate(oThreadBox.TerminateByDelegateOnly);

			//Give it a chance to read the thread box because of
			//the references that get passed and how thread boxes are
			//usually queued up.  While this isn't 100% guarantee, it
			//allows for a 2 second window in which we should.
			for (int i = 0; i < 20; i++)
			{
				if (oCallback.UICreated)
				{
					break;
				}
				Thread.Sleep(100);
				Application.DoEvents();
			}

			RunDelegateOnThreadedUI(oThreadBox, oInitialize, null);

			// These handlers are attached only for the duration of the call and removed in
			// finally, so progress events never reach a disposed dialog and repeated orders do not
			// stack handlers on the shared RemoteDataAccess.
			m_oAppObject.RemoteDataAccess.ChunkCount += new OnChunkCountHandler(OnChunkCount);
			m_oAppObject.RemoteDataAccess.ChunkMaxCount += new OnChunkMaxCountHandler(OnChunkMaxCount);
			m_oAppObject.RemoteDataAccess.ChunkDisableCancel += new OnChunkDisableCancelHandler(OnChunkDisableCancel);
			m_oAppObject.RemoteDataAccess.SetText += new OnTextUpdatedHandler(OnSetText);
			try
			{
				DoPerformThreadedServerClientCommunicationForOrder();
			}
			finally
			{
				m_oAppObject.RemoteDataAccess.ChunkCount -= new OnChunkCountHandler(OnChunkCount);
				m_oAppObject.RemoteDataAccess.ChunkMaxCount -= new OnChunkMaxCountHandler(OnChunkMaxCount);
				m_oAppObject.RemoteDataAccess.ChunkDisableCancel -= new OnChunkDisableCancelHandler(OnChunkDisableCancel);
				m_oAppObject.RemoteDataAccess.SetText -= new OnTextUpdatedHandler(OnSetText);

				// Terminate closes the dialog so ShowDialog in DoOrder returns; it runs in finally
				// so the dialog closes even when the call throws.
				RunDelegateOnThreadedUI(oThreadBox, oTerminate, null);
			}
		}
		#endregion

		#region DoBizLogicGetServerInfoThreaded
		private void DoBizLogicGetServerInfoThreaded()
		{
			try
			{
				// Manufacturers skip the timestamp check and always fetch the current hash codes.
				if (m_oAppObject.User.Manufacturer)
				{
					dah_alHashCodes = new LineItemMasterHashCodeList();
					dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes, m_oAppObject.User.MachineID, m_oAppObject.User.UserID, m_oQuote.QuotationID);
				}
				else
				{
					DateTime dtServerQuoteTimeStamp = DateTime.MinValue;
					ReturnCodes oReturn = m_oAppObject.RemoteDataAccess.GetQuoteLastUpdated(m_oQuote.QuotationID, ref dtServerQuoteTimeStamp);

					if (oReturn == ReturnCodes.Success)
					{
						//Compare against the local time of the last server update for this quote.
						if (dtServerQuoteTimeStamp > m_oAppObject.LocalDataAccess.GetLastUpdateTime(m_oQuote.QuotationID))
						{
							dah_alHashCodes = new LineItemMasterHashCodeList();
							dah_oRDARC = oReturn;
						}
						else
						{
							//Check to see if any/all of them are valid.
							bool blnNoLongerValid = false;
							List<Guid> oLineItemMasterIDs = m_oQuote.LoadedLineItemMasterIDs;

							// Lines queued for deletion are added to the ID list without
							// duplicates so the server checks them as well.
							foreach (clsLineItemMaster oLIM in m_oQuote.LineItemMasterListToDelete)
							{
								if (!oLineItemMasterIDs.Contains(oLIM.LineItemMasterID))
								{
									oLineItemMasterIDs.Add(oLIM.LineItemMasterID);
								}
							}

							//Ensure the line items are already server side up-to-date by checking if they are no longer valid (or missing).
							//If this is removed, the user would but forced to download all lines after upload quote lines.
							//We don't want to force the user to download more than they have to (after the first time they download it).
							oReturn = m_oAppObject.RemoteDataAccess.ValidLineItemMasterIDS(m_oQuote.QuotationID, oLineItemMasterIDs, out blnNoLongerValid);

							if (oReturn == ReturnCodes.Success)
							{
								// A true result means the server no longer holds some lines, so
								// fresh hash codes are fetched for the upload; a false result is
								// treated as missing data and stops the order.
								if (blnNoLongerValid)
								{
									//One of the objects was no longer valid.  Lets get all of the new 
									//hash codes and return the message so the upload works.
									dah_alHashCodes = new LineItemMasterHashCodeList();
									dah_oRDARC = m_oAppObject.RemoteDataAccess.DoGetHashCodesForLineItemMasters(ref dah_alHashCodes, m_oAppObject.User.MachineID, m_oAppObject.User.UserID, m_oQuote.QuotationID); ;
								}
								else
								{
									dah_oRDARC = ReturnCodes.DataNotFoundInDatabase;
									dah_sXMLMessage = "This quote is missing line item information.  " +
										"Please re-import the quote by right-clicking on it in the project tree and choosing Download From Server -> Force Download of All Lines";
								}
							}
							else
							{
								dah_oRDARC = oReturn;
								ReturnCodeErrorMessage oReturnError = new ReturnCodeErrorMessage(oReturn);
								dah_sXMLMessage = QuoteManagementResources.Strings.OrderAttemptFailed +
									oReturnError.DisplayMessage;
							}
						}
					}
					else
					{
						dah_oRDARC = oReturn;
						dah_sXMLMessage = QuoteManagementResources.Strings.FailedToGetTimeStamp;
					}
				}
			}
			catch
			{
				// Any exception becomes BusinessLogicFailed and leaves dah_sXMLMessage as it was,
				// so DoOrder reports the generic network error.
				dah_oRDARC = ReturnCodes.BusinessLogicFailed;
			}
		}

		private void GetServerInfoThreaded(object o)
		{
			IASIProgressCallback5 oCallback = o as IASIProgressCallback5;
			ZALDETIAThreadBox5 oThreadBox = (ZALDETIAThreadBox5)oCallback;

			ZALDETIAThreadBox5.NoParameterDelegate oInitialize =
				new ZALDETIAThreadBox5.NoParameterDelegate(oThreadBox.InitializeByDelegateOnly);
			ZALDETIAThreadBox5.NoParameterDelegate oTerminate =
				new ZALDETIAThreadBox5.NoParameterDelegate(oThreadBox.TerminateByDelegateOnly);

			//Give it a chance to read the thread box because of
			//the references that get passed and how thread boxes are
			//usually queued up.  While this isn't 100% guarantee, it
			//allows for a 2 second window in which we should.
			for (int i = 0; i < 20; i++)
			{
				if (oCallback.UICreated)
				{
					break;
				}
				Thread.Sleep(100);
				Application.DoEvents();
			}

			RunDelegateOnThreadedUI(oThreadBox, oInitialize, null);
			try
			{
				DoBizLogicGetServerInfoThreaded();
			}
			finally
			{
				RunDelegateOnThreadedUI(oThreadBox, oTerminate, null);
			}
		}

		private void RunDelegateOnThreadedUI(ZALDETIAThreadBox5 threadedDialog, Delegate inputDelegate, object[] options)
		{
			// Calls are skipped once the user cancels or before the handle exists, since Invoke
			// needs a created window.
			if (threadedDialog.UICreated && (!threadedDialog.Canceled))
			{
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

		private void RunDelegateOnThreadedUI(ZALDETIAThreadBox4 threadedDialog, Delegate inputDelegate, object[] options)
		{
			if (threadedDialog.UICreated && (!threadedDialog.Canceled))
			{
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
		#endregion

	}
}
