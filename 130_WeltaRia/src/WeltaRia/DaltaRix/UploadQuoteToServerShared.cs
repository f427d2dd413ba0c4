/*
 * Uploads one locally stored quote to the server, either as a plain save or as an order, and
 * records each failed attempt. UploadQuoteToServer reads the quote's queued background process and
 * dirty bit, then loads the quote. It checks that the server timestamp and line item masters match
 * the local copy and fetches line item master hash codes. It then hands off to DoProcessOrder or
 * DoProcessSaveToServer. Most failures raise the quote's local upload count, and once that count
 * reaches appConfig.MaxUploadAttempts the quote is saved with an error message. Every message goes
 * through the WriteMessage overloads to a log file beside the assembly, and also into the caller's
 * list when errors are tracked.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using WeltaRia.Log;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess;
using ZALDETIA.User;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Text;
using w = WeltaRia.WebCommon;


namespace WeltaRia.DaltaRix
{
	/// <summary>
	/// Holds the local and remote data access objects, the user and the two callbacks given to the
	/// constructor, and every upload call made through an instance uses them.
	/// </summary>
	public class UploadQuoteToServerShared
	{
		/// <summary>
		/// Called with the loaded quote just before and just after an upload; its bool return value
		/// is discarded by this class.
		/// </summary>
		public delegate bool BeforeAfterQuoteUploadHandler(clsQuotation quote);

		/// <summary>
		/// Used for all local reads and writes: loading the quote, queue state, dirty bits, upload
		/// counts and saving error states.
		/// </summary>
		private clsDataAccess m_oLocalDataAccess = null;
		private clsDataAccess m_oThreadDataAccess = null; // Note - m_oThreadDataAccess is not used in this class, but is passed to the instance of Messages for use in that class
		/// <summary>
		/// Used for line item master validation, saving, ordering, templates and the child quote
		/// flag; the server timestamp and hash codes come from a separate RemoteDataAccess built
		/// inside UploadQuoteToServer.
		/// </summary>
		private IRemoteDataAccess m_oRemoteDataAccess = null;
		/// <summary>
		/// May be null; it is checked before each call.
		/// </summary>
		private BeforeAfterQuoteUploadHandler BeforeQuoteUpload { get; set; }
		private BeforeAfterQuoteUploadHandler AfterQuoteUpload { get; set; }
		private clsUser m_oUser = null;
		/// <summary>
		/// Stays null only if the constructor fails before creating it; the WriteMessage overloads
		/// skip logging while it is null.
		/// </summary>
		private LogUtility m_oLU = null;

		/// <summary>
		/// Stores the collaborators and creates one log writer per instance, in the folder that
		/// holds this assembly.
		/// </summary>
		public UploadQuoteToServerShared(clsDataAccess localDataAccess, clsDataAccess threadDataAccess, IRemoteDataAccess remoteDataAccess,
			clsUser user, BeforeAfterQuoteUploadHandler beforeQuoteUpload, BeforeAfterQuoteUploadHandler afterQuoteUpload)
		{
			m_oLocalDataAccess = localDataAccess;
			m_oThreadDataAccess = threadDataAccess;
			m_oRemoteDataAccess = remoteDataAccess;
			m_oUser = user;
			string strLUPath = "";

			// Due to a problem with some systems, it has become necessary to place the log file directly where the assembly is running
			string fullPath = typeof(UploadQuoteToServerShared).Assembly.Location;
			// The log file goes in the folder that holds this assembly.
			strLUPath = System.IO.Path.GetDirectoryName(fullPath);

			// The log file name is fixed, so every instance writes to the same file in that
			// folder.
			m_oLU = new LogUtility(strLUPath, "MessagesUQT.log", false, 14);
			BeforeQuoteUpload = beforeQuoteUpload;
			AfterQuoteUpload = afterQuoteUpload;
		}

		/// <summary>
		/// Returns true when the upload succeeds or when the quote no longer needs uploading, and
		/// false otherwise. Messages are added to errorMessages only when trackErrors is true, so
		/// the list may be null when it is false. calledDuringLogOff is passed on to the save path
		/// only.
		/// </summary>
		public bool UploadQuoteToServer(Guid quoteID, bool trackErrors, ref List<string> errorMessages, clsApplicationConfiguration appConfig, bool calledDuringLogOff = false)
		{			
			Guid userId;
			Guid quoteBackgroundProcessUserId;
			int quoteBackgroundProcessDirtyBit;
			bool result = false;
			string msg;
			// These defaults remain in error messages when the name lookup fails or throws before
			// filling them.
			string quoteNumber = "Unknown";
			string quoteName = "Unknown";
			// Built before the try block so that the catch block can use it.
			string uploadFailedHeader = string.Format(IxnoLin.Strings.UploadQuoteFailed, appConfig.SystemNameRetailQuoteSingularCaps);
			try
			{
				m_oLocalDataAccess.GetQuoteNameAndNumber(quoteID, ref quoteName, ref quoteNumber);
				QueueBackgroundProcess queueBackgroundProcess = m_oLocalDataAccess.GetQuoteBackgroundProcess(quoteID, out quoteBackgroundProcessUserId, out quoteBackgroundProcessDirtyBit);
				// A quote that is neither queued nor marked UploadToServer has nothing to send, so
				// true is returned and the caller treats it as done. For example, a process of
				// None with a dirty bit of None returns here. A quote queued for Order goes on
				// whatever its dirty bit is.
				if (queueBackgroundProcess == QueueBackgroundProcess.None && quoteBackgroundProcessDirtyBit != (int)LocalQuoteDirtyBit.UploadToServer)
				{
					msg = string.Format(IxnoLin.Strings.QuoteQuoteIdIsNoLongerDirtyOrQueuedForBackgroundProcess, appConfig.SystemNameRetailQuoteSingularCaps, quoteID.ToString());
					WriteMessage(msg);
					return true;
				}

				// A queued quote is saved under the user who queued it, and an unqueued one under
				// the current user.
				if (queueBackgroundProcess == QueueBackgroundProcess.None)
				{
					userId = m_oUser.UserID;
				}
				else
				{
					userId = quoteBackgroundProcessUserId;
				}

                // Else we could throw network may not be available exceptions
                string strQuoteErrorDetails = string.Empty;
                bool internalCanNotLoadQuoteFile = false;
                // The ref flag separates a quote file that exists but cannot be loaded from one
                // that was not found, and it picks the message below.
                clsQuotation oQuote = m_oLocalDataAccess.LoadQuote(quoteID, true, false, true, ref internalCanNotLoadQuoteFile);
                // offline quote message problem
                if (oQuote == null)
                {
                    if (internalCanNotLoadQuoteFile)
                    {
                        msg = string.Format(IxnoLin.Strings.UploadQuoteFailedBecauseTheQuoteCannotBeLoaded, appConfig.SystemNameRetailQuoteSingularCaps);
                    }
                    else
                    {
                        msg = string.Format(IxnoLin.Strings.UploadQuoteFailedBecauseTheQuoteFileWasNotFound, appConfig.SystemNameRetailQuoteSingularCaps);
                    }

                    strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, quoteID, quoteNumber, quoteName, msg);
                    this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + strQuoteErrorDetails, trackErrors, ref errorMessages);
                    // Clearing the dirty bit and the queue stops the unloadable quote from being
                    // picked up again, but the failed attempt is still counted.
                    m_oLocalDataAccess.UpdateQuoteDirtyBit(quoteID, LocalQuoteDirtyBit.None);
                    m_oLocalDataAccess.SetQuoteBackgroundProcess(quoteID, QueueBackgroundProcess.None, Guid.Empty);
                    m_oLocalDataAccess.IncreaseUploadCount(quoteID);
                    return false;

                }

				// Runs before any network call, so the callback sees the quote exactly as loaded.
				if (BeforeQuoteUpload != null)
					BeforeQuoteUpload(oQuote);

				// POSMESSAGE
                ZALDETIA.RemoteDataAccess.RemoteDataAccess localRemoteDataAccess = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(appConfig, m_oUser);

				// Get the date the server believes the quote was last updated.
                DateTime serverQuoteUpdatedDateTime = DateTime.MinValue;
                // If the timestamp cannot be read, only the attempt is counted; the dirty bit and
                // queue are left as they are, so the quote is tried again later.
                if (localRemoteDataAccess.GetQuoteLastUpdated(oQuote.QuotationID, ref serverQuoteUpdatedDateTime) != w.ReturnCodes.Success)
                {
                    // POSMESSAGE
                    msg = string.Format(IxnoLin.Strings.UploadQuoteFailedUnableToGetTheQuotesLastModifiedTimestampFromTheServer, appConfig.SystemNameRetailQuotePlural);
                    strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuotationID, oQuote.QuotationName, oQuote.UserQuoteNumber, msg);
                    this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + strQuoteErrorDetails, trackErrors, ref errorMessages);
                    m_oLocalDataAccess.IncreaseUploadCount(quoteID);
                    return false;
                }

				// Both times go to UTC and are compared by their ToString forms, so only the parts
				// that ToString shows count. Two times that differ only in milliseconds compare
				// equal.
				DateTime currentQuoteDateTime = oQuote.LastServerUpdate.ToUniversalTime();
				DateTime currentServerQuoteDateTime = serverQuoteUpdatedDateTime.ToUniversalTime();
				// Any difference, whether earlier or later, means the local copy was not last
				// synced with the server's current version, and the upload stops.
				if (!currentServerQuoteDateTime.ToString().Equals(currentQuoteDateTime.ToString()))
				{
					msg = string.Format(IxnoLin.Strings.UploadQuoteFailedTheServerHasALastModifiedDateOfDate1TheLocalQuoteHasALastModifiedDateOfDate2, appConfig.SystemNameRetailQuoteSingular, serverQuoteUpdatedDateTime.ToString(), oQuote.LastServerUpdate.ToString());
					strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuotationID, oQuote.QuotationName, oQuote.UserQuoteNumber, msg);
					// Only the short header is logged here, without adding it to the list; when
					// tracking, the longer instructions are added instead.
					this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + strQuoteErrorDetails, false, ref errorMessages);

					// The error state is written back through AddSmartQuote so that it stays with
					// the stored quote.
					oQuote.QuoteError = QuoteErrors.NotLoaded;
					oQuote.QuoteErrorMessage = CreateQuoteOldMessage(oQuote.QuotationID, oQuote.LastServerUpdate, serverQuoteUpdatedDateTime, appConfig);

					if (trackErrors)
					{
						errorMessages.Add(oQuote.QuoteErrorMessage);
					}
					m_oLocalDataAccess.AddSmartQuote(oQuote, userId);

					// Errors gathered by the local data access during AddSmartQuote are logged and
					// then cleared so that they do not carry into later calls.
					if (m_oLocalDataAccess.OutputErrors.Count > 0)
					{
						StringBuilder errorMsg = new StringBuilder();
						errorMsg.AppendLine("Unable to set the error status on the quote.");
						foreach (OutputError e in m_oLocalDataAccess.OutputErrors)
						{
							errorMsg.AppendLine(e.Description);
						}

						m_oLocalDataAccess.ClearOutputErrors();
						this.WriteMessage(errorMsg.ToString());
					}
					m_oLocalDataAccess.IncreaseUploadCount(quoteID);
					return false;
				}

				// POSMESSAGE
                //Task 02497
				bool allLineItemMasterIDsAreValid = false;
				// The IDs sent for validation are the loaded line item masters plus those pending
				// deletion, so the server can check the full set the client knows about.
				List<Guid> lineItemMasterIDs = oQuote.LoadedLineItemMasterIDs;
				foreach (clsLineItemMaster lineItemMaster in oQuote.LineItemMasterListToDelete)
				{
					lineItemMasterIDs.Add(lineItemMaster.LineItemMasterID);
				}

                // A failed call is counted and left for a retry, while a successful call reporting
                // a mismatch is handled below like a stale timestamp.
                if (m_oRemoteDataAccess.ValidLineItemMasterIDS(oQuote.QuotationID, lineItemMasterIDs, out allLineItemMasterIDsAreValid) != w.ReturnCodes.Success)
                {
                    // POSMESSAGE
                    msg = string.Format(IxnoLin.Strings.UploadQuoteFailedUnableToValidateLineItemMasterIDs);
                    strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuotationID, oQuote.QuotationName, oQuote.UserQuoteNumber, msg);
                    this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + strQuoteErrorDetails, trackErrors, ref errorMessages);
                    m_oLocalDataAccess.IncreaseUploadCount(quoteID);
                    return false;
                }

				// The server and client hold different line item masters, so the quote is marked
				// with an error and saved, in the same way as the stale timestamp case.
				if (!allLineItemMasterIDsAreValid)
				{
					msg = string.Format(IxnoLin.Strings.UploadQuoteFailedTheServerAndClientHaveDifferentLineItemMasters);
					strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuotationID, oQuote.QuotationName, oQuote.UserQuoteNumber, msg);
					this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + strQuoteErrorDetails, false, ref errorMessages);

					oQuote.QuoteError = QuoteErrors.NotLoaded;
					oQuote.QuoteErrorMessage = CreateQuoteLineItemMasterSyncMessage(oQuote.QuotationID, appConfig);

					if (trackErrors)
					{
						errorMessages.Add(oQuote.QuoteErrorMessage);
					}
					m_oLocalDataAccess.AddSmartQuote(oQuote, userId);

					if (m_oLocalDataAccess.OutputErrors.Count > 0)
					{
						StringBuilder errorMsg = new StringBuilder();
						errorMsg.AppendLine("Unable to set the error status on the quote.");
						foreach (OutputError e in m_oLocalDataAccess.OutputErrors)
						{
							errorMsg.AppendLine(e.Description);
						}

						m_oLocalDataAccess.ClearOutputErrors();
						this.WriteMessage(errorMsg.ToString());
					}
					m_oLocalDataAccess.IncreaseUploadCount(quoteID);
					return false;
				}

				// Heavy synchronization operations should be done before a lock is obtained
				LineItemMasterHashCodeList hashCodeCollection = new LineItemMasterHashCodeList();

                // POSMESSAGE
                localRemoteDataAccess.DoGetHashCodesForLineItemMasters(ref hashCodeCollection, m_oUser.MachineID, m_oUser.UserID, oQuote.QuotationID);

				// Only a quote queued as Order is ordered; every other queue value, including
				// None, is saved to the server.
				if (queueBackgroundProcess == QueueBackgroundProcess.Order)
				{
					result = DoProcessOrder(quoteID, oQuote, hashCodeCollection, userId, trackErrors, appConfig, ref errorMessages);
				}
				else
				{
					result = DoProcessSaveToServer(quoteID, oQuote, hashCodeCollection, userId, trackErrors, appConfig, ref errorMessages, calledDuringLogOff);
				}

				// Determine if this was a template to be uploaded.
				if (result == true && oQuote.Status == QuoteStatus.QuoteTemplate)
				{
					clsTemplate oTemplateToStoreOnServer = new clsTemplate();
					oTemplateToStoreOnServer = m_oLocalDataAccess.GetTemplateByQuoteID(quoteID);

					bool bIsSaveTemplateSuccessful;
					m_oRemoteDataAccess.SaveTemplate(oTemplateToStoreOnServer, out bIsSaveTemplateSuccessful);
				}

				// A quote marked for deletion is removed locally only after its upload succeeded.
				if (result == true && m_oLocalDataAccess.IsQuoteMarkedForDeletion(quoteID))
				{
					m_oLocalDataAccess.DeleteQuote(quoteID);
				}

				// Reached whenever one of the processing methods has run, so this callback fires
				// for both a true and a false result. The early returns above skip it.
				if (AfterQuoteUpload != null)
					AfterQuoteUpload(oQuote);

				oQuote = null;
			}
			catch (Exception ex)
			{
				string quoteErrorInfo = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, quoteID, quoteNumber, quoteName, ex.ToString());
				this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + quoteErrorInfo, trackErrors, ref errorMessages);
				m_oLocalDataAccess.IncreaseUploadCount(quoteID);
				result = false;
			}
			
			return result;
		}
		
		/// <summary>
		/// g is the quote ID. Sends the quote with SaveQuote, or first replaces it with the cached
		/// copy when the cache is at least as new as the local and server versions.
		/// </summary>
		private bool DoProcessSaveToServer(Guid g, clsQuotation oQuote, w.LineItemMasterHashCodeList alHashCodes,
			Guid UserID, bool TrackErrors, clsApplicationConfiguration appConfig, ref List<string> errorMessages, bool calledDuringLogOff = false)
		{
			string responseMessage = "";
			String strMessage;

			DateTime cacheLastUpdate = new DateTime();
			DateTime serverLastModifyTime = new DateTime();

			//Task277409 - Mobile Receive 3 - Get LastUpdate of quote cache
			if (m_oLocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache) {
                cacheLastUpdate = m_oLocalDataAccess.QuoteCacheOptions.GetCacheLastUpdateTime(g);

                // do a remote call to get the last modify time
                this.m_oRemoteDataAccess.GetQuoteLastUpdated(g, ref serverLastModifyTime);
            }

            //Task 02547 In this step, check to see if there are any recent updates from the server for this quote.
            if (m_oLocalDataAccess.QuoteCacheOptions.SaveAndOpenQuoteFromCache && 
                m_oLocalDataAccess.QuoteCacheOptions.Enabled && 
                m_oLocalDataAccess.QuoteCacheOptions.QuoteExistOnCache(g) && 
                m_oLocalDataAccess.GetLastUpdateTime(g) <= cacheLastUpdate && 
                serverLastModifyTime <= cacheLastUpdate)
            {
				// When overwriting the quote file with a backup file there may be problems 
				// unless the meta data is also preserved so save it.
                Guid originalQuoteId = oQuote.QuotationID;

				// create the replacement file
                oQuote = new clsQuotation();
                // A fresh quote object keeps the original ID so that LoadQuoteFromCache fills the
                // right quote.
                oQuote.QuotationID = originalQuoteId;

				// copy the quote from the quote cache
				if (!m_oLocalDataAccess.LoadQuoteFromCache(ref oQuote, false))
				{
					// A failed cache load returns false without counting an attempt or logging.
					return false;
				}
            }

			string strQuoteErrorDetails = string.Empty;
			string msg = string.Format(IxnoLin.Strings.UploadQuoteFailed, appConfig.SystemNameRetailQuoteSingularCaps);
            w.ReturnCodes e = this.m_oRemoteDataAccess.SaveQuote(oQuote, ref responseMessage, alHashCodes, false);

			switch (e)
			{
				// ServerBusy is not counted as an attempt, but it still reaches the limit check
				// below.
				case w.ReturnCodes.ServerBusy:
					break;

				case w.ReturnCodes.Success:
					// Success from the server is not enough: if ProcessMessageDisplay yields
					// nothing, the upload is treated as failed and any raw response text is
					// logged.
					if (string.IsNullOrEmpty(Messages.ProcessMessageDisplay(responseMessage)))
					{
						if (responseMessage != null && responseMessage.Length > 0)
						{
							strMessage = responseMessage;
							strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuotationID, oQuote.QuotationName, oQuote.UserQuoteNumber, strMessage);
							this.WriteMessage(msg + System.Environment.NewLine + strQuoteErrorDetails, TrackErrors, ref errorMessages);
						}

						m_oLocalDataAccess.IncreaseUploadCount(g);
						return false;
					}

					// A successful save must return a quote number; without one the method returns
					// false without logging or counting.
					QuoteData oQD = Messages.FillQuoteData(responseMessage);
					if (oQD.UserQuoteNumber != null && oQD.UserQuoteNumber.Length > 0)
					{
						oQuote.UserQuoteNumber = oQD.UserQuoteNumber;
						oQuote.LastServerUpdate = oQD.LastServerUpdate;
						// The dirty bit becomes UploadToCache only when both data caching and the
						// quote cache are enabled, and None otherwise.
						LocalQuoteDirtyBit valNewDirtyBit = appConfig.AllowDataCaching && m_oLocalDataAccess.QuoteCacheOptions.Enabled ? LocalQuoteDirtyBit.UploadToCache : LocalQuoteDirtyBit.None;
						if (calledDuringLogOff)
						{
							// We don't need to worry about exclusivity since we just acquired the lock.
							m_oLocalDataAccess.AddSmartQuote(oQuote, oQuote.PIT.gUserID);
						}
						else
						{
							// Task277370 - Mobile Receive 2 - Alter dirty bit on cache after upload.
							m_oLocalDataAccess.EditQuote(oQuote, false, valNewDirtyBit);
						}

						strMessage = string.Format(IxnoLin.Strings.UploadedQuoteQuoteNumber, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.UserQuoteNumber);
						WriteMessage(strMessage);
						return true;
					}
					else
					{
						return false;
					}

				// Any other return code counts as one failed attempt.
				default:
					m_oLocalDataAccess.IncreaseUploadCount(g);
					break;
			}

            // With MaxUploadAttempts of 3, the third counted failure makes the count 3, so the
            // quote is saved with an error saying it was tried 3 times.
            if (this.m_oLocalDataAccess.GetUploadCount(g) >= appConfig.MaxUploadAttempts)
			{
				oQuote.QuoteError = QuoteErrors.NotLoaded;
				oQuote.QuoteErrorMessage = CreateCountExceededErrorMessage(this.m_oLocalDataAccess.GetUploadCount(g), appConfig);
				if (TrackErrors)
				{
					errorMessages.Add(oQuote.QuoteErrorMessage);
				}

				m_oLocalDataAccess.AddSmartQuote(oQuote, UserID);
				strMessage = oQuote.QuoteErrorMessage;
				strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.QuotationID, oQuote.QuotationName, oQuote.UserQuoteNumber, strMessage);
				WriteMessage(msg + System.Environment.NewLine + strQuoteErrorDetails, TrackErrors, ref errorMessages);
			}

			return false;
		}

		/// <summary>
		/// Loads the quote only to read how many child quotes it has and send that count to the
		/// server. The dirty bit is cleared only on success, and the background process is left
		/// unchanged.
		/// </summary>
		public bool DoUpdateChildQuoteFlag(Guid quoteID, bool trackErrors, clsApplicationConfiguration appConfig, ref List<string> errorMessages)
		{
			bool result = false;
			string quoteNumber = "Unknown";
			string quoteName = "Unknown";
			string msg;
			string uploadFailedHeader = string.Format(IxnoLin.Strings.UploadQuoteFailed, appConfig.SystemNameRetailQuoteSingularCaps);
			try
			{
				this.m_oLocalDataAccess.GetQuoteNameAndNumber(quoteID, ref quoteName, ref quoteNumber);
                
                //Else we could throw network may not be available exceptions
                // POSMESSAGE
                string strQuoteErrorDetails = string.Empty;
                bool internalCanNotLoadQuoteFile = false;
                clsQuotation oQuote = m_oLocalDataAccess.LoadQuote(quoteID, true, false, true, ref internalCanNotLoadQuoteFile);
                // offline quote message problem
                if (oQuote == null)
                {
                    if (internalCanNotLoadQuoteFile)
                    {
                        msg = string.Format(IxnoLin.Strings.UploadQuoteFailedBecauseTheQuoteCannotBeLoaded, appConfig.SystemNameRetailQuoteSingularCaps);
                    }
                    else
                    {
                        msg = string.Format(IxnoLin.Strings.UploadQuoteFailedBecauseTheQuoteFileWasNotFound, appConfig.SystemNameRetailQuoteSingularCaps);
                    }

                    strQuoteErrorDetails = string.Format(IxnoLin.Strings.QuoteErrorInfo, appConfig.SystemNameRetailQuoteSingularCaps, quoteID, quoteNumber, quoteName, msg);
                    this.WriteMessage(uploadFailedHeader + System.Environment.NewLine + strQuoteErrorDetails, trackErrors, ref errorMessages);
                    m_oLocalDataAccess.UpdateQuoteDirtyBit(quoteID, LocalQuoteDirtyBit.None);
                    m_oLocalDataAccess.SetQuoteBackgroundProcess(quoteID, QueueBackgroundProcess.None, Guid.Empty);
                    m_oLocalDataAccess.IncreaseUploadCount(quoteID);
                    return false;

                }

				// result is true only when the server returns Success.
				result = this.m_oRemoteDataAccess.UpdateChildQuoteFlag(quoteID, oQuote.ChildQuotes.Count) == w.ReturnCodes.Success;
				if (result)
				{
					this.m_oLocalDataAccess.UpdateQuoteDirtyBit(quoteID, LocalQuoteDirtyBit.None);
				}
			}
			catch (Exception ex)
			{
				// The log gets the exception source and stack trace, but the caller's list gets
				// only the message.
				WriteMessage(ex.Message, ex.Source, ex.StackTrace);
				if (trackErrors)
				{
					errorMessages.Add(ex.Message);
				}

				m_oLocalDataAccess.IncreaseUploadCount(quoteID);
				result = false;
			}

			return result;
		}

		/// <summary>
		/// Places the quote as an order on the server, runs the response through Messages, then
		/// stores the returned quote number. Failures are counted in the same way as in the save
		/// path.
		/// </summary>
		private bool DoProcessOrder(Guid g, clsQuotation oQuote, LineItemMasterHashCodeList alHashCodes, Guid UserID, bool TrackErrors, clsApplicationConfiguration appConfig, ref List<string> errorMessages)
		{
			string responseMessage = String.Empty;
			w.ReturnCodes returnCode;
			string msg;

			// POSMESSAGE
			bool bIsPONumberAvail = !String.IsNullOrEmpty(oQuote.PONumber) && appConfig.StorePONumberONSave
				&& appConfig.baseQuoteHeaderConfiguration.ConfigValues.ContainsKey("PurchaseOrder")
				&& appConfig.baseQuoteHeaderConfiguration.ConfigValues["PurchaseOrder"].CheckForDuplicate
				&& (oQuote.Status != QuoteStatus.Ordered || !appConfig.baseQuoteHeaderConfiguration.ConfigValues["PurchaseOrder"].LockIfOrdered);

			try
			{
				returnCode = m_oRemoteDataAccess.DoOrder(oQuote, ref responseMessage, alHashCodes, UserID, false);
			}
			catch
			{
				// Any exception from DoOrder is treated as a network problem, so it is logged and
				// counted like any other failure.
				returnCode = w.ReturnCodes.NetworkProblems;
			}

			if (returnCode != w.ReturnCodes.Success)
			{
				msg = string.Format(IxnoLin.Strings.OrderQuoteInBackgroundQuoteNumberFailedWithStatusOfStatusMsg, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.UserQuoteNumber, returnCode.ToString());
				this.WriteMessage(msg, TrackErrors, ref errorMessages);
				// A busy server does not use up an attempt, but the limit check still runs.
				if (returnCode != w.ReturnCodes.ServerBusy)
				{
					m_oLocalDataAccess.IncreaseUploadCount(g);
				}
				if (m_oLocalDataAccess.GetUploadCount(g) >= appConfig.MaxUploadAttempts)
				{
					oQuote.QuoteError = QuoteErrors.NotLoaded;
					oQuote.QuoteErrorMessage = CreateCountExceededErrorMessage(m_oLocalDataAccess.GetUploadCount(g), appConfig);
					if (TrackErrors)
					{
						errorMessages.Add(oQuote.QuoteErrorMessage);
					}

					m_oLocalDataAccess.AddSmartQuote(oQuote, UserID);
				}
				return false;
			}

			string displayMessage = String.Empty;
			if (!String.IsNullOrEmpty(responseMessage))
			{
				displayMessage = Messages.ProcessMessageDisplay(responseMessage);
			}

			// An order response with no displayable text is treated as a general network failure
			// and counted.
			if (String.IsNullOrEmpty(displayMessage))
			{
				msg = string.Format(IxnoLin.Strings.OrderQuoteInBackgroundQuoteNumberFailedNoMessageReceivedForOrderGeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.UserQuoteNumber, IxnoLin.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly);
				this.WriteMessage(msg, TrackErrors, ref errorMessages);
				m_oLocalDataAccess.IncreaseUploadCount(g);
				return false;
			}

			bool messageProcessed;
			// Both data access objects go to Messages. It is disposed in the finally block even if
			// ProcessMessage throws, and the exception then reaches the catch block in
			// UploadQuoteToServer.
			Messages messages = new Messages(m_oLocalDataAccess, m_oThreadDataAccess, oQuote, appConfig, m_oUser);
			try
			{
				Message message = new Message();
				message.MessageText = responseMessage;
				bool messageFlag = false;
				messageProcessed = messages.ProcessMessage(message, ref messageFlag);
			}
			finally
			{
				messages.Dispose();
				messages = null;
			}

			if (!messageProcessed)
			{
				if (String.IsNullOrEmpty(displayMessage))
				{
					displayMessage = IxnoLin.Strings.GeneralNetworkErrorPleaseEnsureYourNetworkIsOperatingProperly;
				}
				// The display text is appended straight after the formatted failure message.
				msg = string.Format(IxnoLin.Strings.OrderQuoteQuoteNumberFailed, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.UserQuoteNumber);
				this.WriteMessage(msg + displayMessage, TrackErrors, ref errorMessages);
				m_oLocalDataAccess.IncreaseUploadCount(g);
				return false;
			}

			// The order queue entry is cleared once the response has been processed, before the
			// quote number is checked, so a false result at the end still leaves the quote
			// unqueued.
			m_oLocalDataAccess.SetQuoteBackgroundProcess(oQuote.QuotationID, QueueBackgroundProcess.None, Guid.Empty);
			QuoteData oQD = Messages.FillQuoteData(responseMessage);
			if (!String.IsNullOrEmpty(oQD.UserQuoteNumber))
			{
				// POSMESSAGE
				oQuote.UserQuoteNumber = oQD.UserQuoteNumber;
				oQuote.LastServerUpdate = oQD.LastServerUpdate;
				LocalQuoteDirtyBit valNewDirtyBit = appConfig.AllowDataCaching && m_oLocalDataAccess.QuoteCacheOptions.Enabled ? LocalQuoteDirtyBit.UploadToCache : LocalQuoteDirtyBit.None;
				// Saved with the same dirty bit rule as the save path, using UploadToCache only
				// when both caching settings allow it.
				m_oLocalDataAccess.EditQuote(oQuote, false, valNewDirtyBit);

				msg = string.Format(IxnoLin.Strings.OrderQuoteInBackgroundSuccessfulQuoteNumber, appConfig.SystemNameRetailQuoteSingularCaps, oQuote.UserQuoteNumber);
				this.WriteMessage(msg);

				if (bIsPONumberAvail)
				{
					// The PO number is recorded against the client and the new quote number only
					// after the order has been saved locally.
					m_oRemoteDataAccess.DuplicatePONumberClass(oQuote.PONumber, oQuote.ClientID, oQuote.UserQuoteNumber);
				}
				return true;
			}

			return false;
		}

		/// <summary>
		/// Count is the stored upload count and is shown in the second of the three lines.
		/// </summary>
		private string CreateCountExceededErrorMessage(int Count, clsApplicationConfiguration appConfig)
		{
			StringBuilder msg = new StringBuilder();
			msg.AppendLine(string.Format(IxnoLin.Strings.ThisQuoteHasExceededTheMaximumNumberOfUploadAttempts, appConfig.SystemNameRetailQuoteSingular));
			msg.AppendLine(string.Format(IxnoLin.Strings.WeHaveTriedToUploadThisQuoteNTimes, appConfig.SystemNameRetailQuoteSingular, Count.ToString()));
			msg.AppendLine(string.Format(IxnoLin.Strings.PleaseClearThisErrorMessageAndTryToUploadTheQuoteManually, appConfig.SystemNameRetailQuoteSingular));
			return msg.ToString();
		}

		/// <summary>
		/// The dates are shown through ToString as given, that is, not converted to UTC, followed
		/// by two sets of steps: one for dropping the local changes and one for keeping them.
		/// </summary>
		private string CreateQuoteOldMessage(Guid QuoteID, DateTime CurrentQuoteDate, DateTime ServerQuoteDate, clsApplicationConfiguration appConfig)
		{
			StringBuilder msg = new StringBuilder();
			msg.Append(String.Format(IxnoLin.Strings.YourCopyOfThisQuoteIsOutOfDate, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.YourQuoteWasLastModifiedAtDate1, appConfig.SystemNameRetailQuoteSingular, CurrentQuoteDate.ToString())); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.TheServerCopyWasLastModifiedAtDate1, ServerQuoteDate.ToString())); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(IxnoLin.Strings.PleaseDoOneOfTheFollowing); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(IxnoLin.Strings.IfYouDoNotNeedToKeepYourLocalChanges); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.ManuallyImportThisQuoteFromTheServerAndChooseDownloadFromServer, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(IxnoLin.Strings.IfYouDoNeedToKeepYourLocalChangesForReference); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.CloseThisQuote, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.MakeACopyOfThisQuote, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.ImportLatestCopyOfThisQuoteFromTheServer, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.ManuallyMergeYourChangesFromTheCopiedQuoteIntoThisQuote, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			return msg.ToString();
		}

		
		/// <summary>
		/// Uses the same layout as the stale quote message, but its download step is the force
		/// download variant, because the line item masters differ.
		/// </summary>
		private string CreateQuoteLineItemMasterSyncMessage(Guid QuoteID, clsApplicationConfiguration appConfig)
		{
			StringBuilder msg = new StringBuilder();
			msg.Append(String.Format(IxnoLin.Strings.YourCopyOfThisQuoteIsMissingLineItemMastersThatArePresentOnTheServer, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(IxnoLin.Strings.PleaseDoOneOfTheFollowing); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(IxnoLin.Strings.IfYouDoNotNeedToKeepYourLocalChanges); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.ManuallyImportThisQuoteFromTheServerAndChooseDownloadFromServerForceDownload, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(IxnoLin.Strings.IfYouDoNeedToKeepYourLocalChangesForReference); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.CloseThisQuote, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.MakeACopyOfThisQuote, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.ImportLatestCopyOfThisQuoteFromTheServer, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(String.Format(IxnoLin.Strings.ManuallyMergeYourChangesFromTheCopiedQuoteIntoThisQuote, appConfig.SystemNameRetailQuoteSingular)); 
			msg.Append(System.Environment.NewLine);
			msg.Append(System.Environment.NewLine);
			return msg.ToString();
		}

		/// <summary>
		/// Adds a fixed tag to each log line. Any exception from the log writer is swallowed, so
		/// logging can never stop an upload.
		/// </summary>
		private void WriteMessage(string Message)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage("[UQT]" + Message);
				}
				catch
				{ }
			}
		}

		/// <summary>
		/// When AddToErrorList is true the message goes into errorMessages before it is logged, so
		/// the list must not be null in that case.
		/// </summary>
		private void WriteMessage(string Message, bool AddToErrorList, ref List<string> errorMessages)
		{
			if (AddToErrorList == true)
			{
				errorMessages.Add(Message);
			}
			WriteMessage(Message);
		}

		/// <summary>
		/// Used by the child quote flag path to log an exception's source and stack trace with the
		/// same tag and swallowing rule.
		/// </summary>
		private void WriteMessage(string Message, string ErrorSource, string StackTrace)
		{
			if (m_oLU != null)
			{
				try
				{
					m_oLU.PostMessage("[UQT]" + Message, ErrorSource, StackTrace);
				}
				catch
				{ }
			}
		}
	}
}
