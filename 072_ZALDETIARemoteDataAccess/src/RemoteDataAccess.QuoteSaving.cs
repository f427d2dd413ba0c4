/*
 * Sends and fetches quote-related data through the remote quote and secure web services: reason
 * and responsibility codes, client disclaimers, preferences, upload error logs and whole quotes.
 * Every public method here calls a private worker, and when the worker reports InvalidSessionID it
 * calls LoginUser and runs the worker once more. A quote save checks the server lock and
 * reconciles hash codes so that unit configurations and drawings the server already holds are
 * flagged not to serialize. It then uploads the zipped quote and each line as numbered binary
 * chunks, and finally asks the service to save lines and quote from the chunk keys. Progress is
 * reported through the SetText, ChunkMaxCount, ChunkCount and ChunkDisableCancel callbacks when
 * they are set. Payload compression follows the service version that GetQuoteService or
 * GetSecureServices reports.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Management;
using System.Xml;
using System.Windows.Forms;
using System.IO;
using System.Xml.Serialization;
using System.Globalization;


using ZALDETIA;
using Ionic.Zip;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;

using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.RemoteDataAccess.sQuote;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using ReturnCodes = WeltaRia.WebCommon.ReturnCodes;

namespace ZALDETIA.RemoteDataAccess
{
	public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess
		, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
		/// <summary>
		/// Replaces rcl with a fresh list before doing anything else, so the caller's list is
		/// empty, not unchanged, when the service cannot be reached or the call fails. On Success
		/// the reply is decompressed, parsed into an XmlDocument and loaded from its root element.
		/// If GetSecureServices fails, the code it set is returned.
		/// </summary>
		private ReturnCodes FillReasonCodesP(ref ReasonCodeList rcl)
		{
			XmlNode xmlSerializationNode;
			string xmlSerialization = "";

            rcl = new ReasonCodeList();
			ReturnCodes rtc;
            SecureServices oSecureServices;
            int? version;
            if (GetSecureServices(out oSecureServices, out version, out rtc))
			{
				rtc = oSecureServices.GetReasonCodes(ref xmlSerialization);
				if (rtc == ReturnCodes.Success)
				{
                    xmlSerialization = DecompressData(xmlSerialization);
					XmlDocument xmlDoc = new XmlDocument();
					// An empty or malformed decompressed string makes LoadXml throw, and nothing
					// here catches it, so the exception reaches the caller.
					xmlDoc.LoadXml(xmlSerialization);
					xmlSerializationNode = xmlDoc.DocumentElement;
				    rcl.LoadSerialization(xmlSerializationNode);
				}
			}
			return rtc;
		}


		#region ResponsibilityCodes

		/// <summary>
		/// These public wrappers retry exactly once after an InvalidSessionID result. A second
		/// failure to authenticate is returned unchanged.
		/// </summary>
		public ReturnCodes FillResponsibilityCodes(ref ResponsibilityCodeList rcl)
		{
			ReturnCodes rtc = FillResponsibilityCodesP(ref rcl);
			if (rtc == ReturnCodes.InvalidSessionID)
			{
				// When the re-login fails, LoginUser's own code is returned, so the caller sees
				// why the retry never ran.
				rtc = LoginUser();
				if (rtc == ReturnCodes.Success)
				{
					rtc = FillResponsibilityCodesP(ref rcl);
				}
			}
			return rtc;
		}
		/// <summary>
		/// Same shape as FillReasonCodesP but calls GetResponsibilityCodes: rcl is replaced up
		/// front and is filled only when the secure service is reachable and reports Success.
		/// </summary>
		private ReturnCodes FillResponsibilityCodesP(ref ResponsibilityCodeList rcl)
		{
			XmlNode xmlSerializationNode;
			string xmlSerialization = "";

			rcl = new ResponsibilityCodeList();
			ReturnCodes rtc;
            SecureServices oSecureServices;
            int? version;
			if (GetSecureServices(out oSecureServices, out version, out rtc))
			{
				rtc = oSecureServices.GetResponsibilityCodes(ref xmlSerialization);
				if (rtc == ReturnCodes.Success)
				{
                    xmlSerialization = DecompressData(xmlSerialization);
                    XmlDocument xmlDoc = new XmlDocument();
					xmlDoc.LoadXml(xmlSerialization);
					xmlSerializationNode = xmlDoc.DocumentElement;
					rcl.LoadSerialization(xmlSerializationNode);
				}
			}
			return rtc;
		}

		#endregion

		#region ClientDisclaimer

		/// <summary>
		/// The out list comes from whichever attempt ran last, so after a retry the empty list from
		/// the first attempt is discarded.
		/// </summary>
		public ReturnCodes GetDisclaimersForClient(Guid clientID, out ClientDisclaimerList lstDisclaimers)
		{
			ReturnCodes rt = GetDisclaimersForClientP(clientID, out lstDisclaimers);
			if (rt == ReturnCodes.InvalidSessionID)
			{
				rt = LoginUser();
				if (rt == ReturnCodes.Success)
				{
					rt = GetDisclaimersForClientP(clientID, out lstDisclaimers);
				}
			}
			return rt;
		}
		/// <summary>
		/// Passes the same integer id to DeleteClientDisclaimerP on both attempts.
		/// </summary>
		public ReturnCodes DeleteClientDisclaimer(int id)
		{
			ReturnCodes rt = DeleteClientDisclaimerP(id);
			if (rt == ReturnCodes.InvalidSessionID)
			{
				rt = LoginUser();
				if (rt == ReturnCodes.Success)
				{
					rt = DeleteClientDisclaimerP(id);
				}
			}
			return rt;
		}
		/// <summary>
		/// The disclaimer is serialized and compressed again on each attempt, because
		/// SaveClientDisclaimerP builds the payload inside the call.
		/// </summary>
		public ReturnCodes SaveClientDisclaimer(ClientDisclaimer disclaimer)
		{
			ReturnCodes rt = SaveClientDisclaimerP(disclaimer);
			if (rt == ReturnCodes.InvalidSessionID)
			{
				rt = LoginUser();
				if (rt == ReturnCodes.Success)
				{
					rt = SaveClientDisclaimerP(disclaimer);
				}
			}
			return rt;
		}
        /// <summary>
        /// ID and value go to the worker unchanged on both attempts.
        /// </summary>
        public ReturnCodes SetClientDisclaimerAsDefault(int ID, int value)
        {
            ReturnCodes rt = SetClientDisclaimerAsDefaultP(ID, value);
            if (rt == ReturnCodes.InvalidSessionID)
            {
                rt = LoginUser();
                if (rt == ReturnCodes.Success)
                {
                    rt = SetClientDisclaimerAsDefaultP(ID, value);
                }
            }
            return rt;
        }

        /// <summary>
        /// The worker behind this wrapper uses the secure service rather than the quote service,
        /// but a session failure there triggers the same single re-login.
        /// </summary>
        public ReturnCodes GetClientDisclaimersForUser(out ClientDisclaimerList lstClientDisclaimerList, Guid userID, Guid clientID)
        {
            ReturnCodes rt = GetClientDisclaimersForUserP(out lstClientDisclaimerList, userID, clientID);
            if (rt == ReturnCodes.InvalidSessionID)
            {
                rt = LoginUser();
                if (rt == ReturnCodes.Success)
                {
                    rt = GetClientDisclaimersForUserP(out lstClientDisclaimerList, userID, clientID);
                }
            }
            return rt;
        }

        /// <summary>
        /// Reads through the quote service and decodes with DecompressUTF8Data, not DecompressData
        /// as the secure-service readers do.
        /// </summary>
        private ReturnCodes GetDisclaimersForClientP(Guid clientID, out ClientDisclaimerList lstDisclaimers)
        {
            // Assigned before any call so the out parameter is always set; it stays empty on every
            // failure path.
            lstDisclaimers = new ClientDisclaimerList();

            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            if (GetQuoteService(out xws, out version, out rtc))
            {
                string xmlSerialization;
                rtc = xws.GetDisclaimersForClient(clientID, out xmlSerialization);
                if (rtc == ReturnCodes.Success)
                {
                    lstDisclaimers.LoadSerialization(DecompressUTF8Data(xmlSerialization));
                }
            }
            return rtc;
        }

        /// <summary>
        /// Returns only the service's code. If GetQuoteService fails, its code is returned and no
        /// delete is sent.
        /// </summary>
        private ReturnCodes DeleteClientDisclaimerP(int id)
        {
            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            if (GetQuoteService(out xws, out version, out rtc))
            {
                rtc = xws.DeleteClientDisclaimer(id);
            }
            return rtc;
        }

        /// <summary>
        /// The payload is compressed with CompressData for the version GetQuoteService reported, so
        /// the same disclaimer can be encoded differently for different service versions.
        /// </summary>
        private ReturnCodes SaveClientDisclaimerP(ClientDisclaimer disclaimer)
        {
            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            if (GetQuoteService(out xws, out version, out rtc))
            {
                rtc = xws.SaveClientDisclaimer(CompressData(
                    disclaimer.GetSerialization(),
                    ServiceType.QuoteService,
                    version));
            }
            return rtc;
        }


        /// <summary>
        /// Sends the whole preferences list as one compressed payload, the same way
        /// SaveClientDisclaimerP sends a disclaimer, and has no retry of its own.
        /// </summary>
        private ReturnCodes SavePreferencesP(clsPreferencesList alPref)
        {
            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            if (GetQuoteService(out xws, out version, out rtc))
            {
                rtc = xws.SavePreferences(CompressData(
                    alPref.GetSerialization(),
                    ServiceType.QuoteService,
                    version));
            }
            return rtc;
        }
        /// <summary>
        /// The ID and value pair goes to the quote service exactly as received; neither is checked
        /// on this side.
        /// </summary>
        private ReturnCodes SetClientDisclaimerAsDefaultP(int ID, int value)
        {
            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            if (GetQuoteService(out xws, out version, out rtc))
            {
                rtc = xws.SetClientDisclaimerAsDefault(ID, value);
            }
            return rtc;
        }

        /// <summary>
        /// Reads from the secure service, then decompresses the reply and loads the list straight
        /// from the string rather than through an XmlDocument as FillReasonCodesP does.
        /// </summary>
        private ReturnCodes GetClientDisclaimersForUserP(out ClientDisclaimerList lstClientDisclaimerList, Guid userID, Guid clientID)
        {
            lstClientDisclaimerList = new ClientDisclaimerList();

            ReturnCodes rtc;
            SecureServices oSecureServices;
            int? version;
            if (GetSecureServices(out oSecureServices, out version, out rtc))
            {
                String xmlSerialization;
                rtc = oSecureServices.GetClientDisclaimersForUser(userID, clientID, out xmlSerialization);
                if (rtc == ReturnCodes.Success)
                {
                    xmlSerialization = DecompressData(xmlSerialization);
                    lstClientDisclaimerList.LoadSerialization(xmlSerialization);
                }
            }
            return rtc;
        }

		#endregion
        #region UploadQuoteErrorLoggingInfo

        /// <summary>
        /// Receives the LoggingInfo and forwards it to the QuoteService.
        /// </summary>
        public ReturnCodes SendUploadQuoteLoggingInfo(IDataAccess.UploadQuoteErrorLoggingInfo info, ref string error)
        {
            // Holds the instance lock for the whole call, re-login included, so it cannot
            // interleave with SaveQuote on the same object, which takes the same lock.
            lock (this)
            {
                ReturnCodes rtc;
                try
                {
                    rtc = SendUploadQuoteLoggingInfoP(info, ref error);
                    if (rtc == ReturnCodes.InvalidSessionID)
                    {
                        rtc = LoginUser();
                        if (rtc == ReturnCodes.Success)
                        {
                            rtc = SendUploadQuoteLoggingInfoP(info, ref error);
                        }
                    }
                }
                catch (ThreadAbortException)
                {
                    // An aborted thread maps to Canceled rather than to the generic Unsuccessful
                    // code below.
                    rtc = ReturnCodes.Canceled;
                }
                catch (Exception ex)
                {
                    rtc = ReturnCodes.Unsuccessful;
                    // The exception's message and stack trace are written into error, replacing
                    // anything the service may have put there.
                    error = ex.Message + Environment.NewLine + ex.StackTrace;
                }
                return rtc;
            }
        }

        private ReturnCodes SendUploadQuoteLoggingInfoP(IDataAccess.UploadQuoteErrorLoggingInfo info, ref string error)
        {
            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            // A null version passes the check and the call is made. Only a known version below 4
            // gets IncompatibleVersion without contacting the service. Unlike the other uploads,
            // the serialization is sent without compression.
            if (GetQuoteService(out xws, out version, out rtc))
            {
                //MinVersion 4 for LoggingInfo
                if (version != null && version < 4)
                    rtc = ReturnCodes.IncompatibleVersion;
                else
                    rtc = xws.SendUploadQuoteLoggingInfo(info.GetSerialization(), ref error);
            }
            return rtc;
        }
        #endregion

        #region QuoteSaving

        /// <summary>
        /// sXML carries the outcome back to the caller. It holds the decompressed server reply on
        /// success or whenever the server sent one, a lock message on QuoteLocked, or the
        /// CreateErrorMessage text when an exception escapes the save.
        /// </summary>
        public ReturnCodes SaveQuote(clsQuotation oQuote, ref string sXML, 
            LineItemMasterHashCodeList alHashCodes, bool UpdateQuoteStatus)
        {
            lock (this)
            {
                ReturnCodes rtc;
                try
                {
                    // An InvalidSessionID result triggers one re-login and one retry. The retry
                    // generates a fresh UniqueTransactionID and uploads all chunks again.
                    rtc = SaveQuoteWrap(oQuote, ref sXML, alHashCodes, UpdateQuoteStatus);
                    if (rtc == ReturnCodes.InvalidSessionID)
                    {
                        rtc = LoginUser();
                        if (rtc == ReturnCodes.Success)
                        {
                            rtc = SaveQuoteWrap(oQuote, ref sXML, alHashCodes, UpdateQuoteStatus);
                        }
                    }
                }
                catch (ThreadAbortException)
                {
                    rtc = ReturnCodes.Canceled;
                }
                catch (Exception ex)
                {
                    rtc = ReturnCodes.Unsuccessful;
                    sXML = this.CreateErrorMessage(ex, oQuote.QuotationID);
                }
                return rtc;
            }
            
        }

        /// <summary>
        /// Runs one attempt of the save in a fixed order: lock check, hash reconciliation, encoding
        /// downgrade, quote chunk upload, line chunk upload, line save, quote save, then flag
        /// resets. The quote save is requested only after the line save reported Success or was not
        /// needed.
        /// </summary>
        private ReturnCodes SaveQuoteWrap(clsQuotation oQuote, ref string sXML, 
            LineItemMasterHashCodeList alHashCodes, bool UpdateQuoteStatus)
        {
            ReturnCodes rtc;
            QuoteService xws;
            int? version;
            // If the quote service cannot be obtained, the code it reported is replaced by Failure
            // in the else branch at the end.
            if (GetQuoteService(out xws, out version, out rtc))
            {
                IFormatProvider culture = CultureInfo.InvariantCulture;

                int lReason = 0;

                // If the lock check itself does not succeed, nothing is uploaded and rtc holds the
                // result of the lock check.
                if ((rtc = IsQuoteLocked(oQuote.QuotationID, ref lReason)) == ReturnCodes.Success)
                {
                    // The lock state arrives as an integer and is cast to LockReason. NotLocked,
                    // Unknown and Queued let the save go ahead; any other value gives QuoteLocked
                    // and a user message.
                    LockReason reason = (LockReason)lReason;
                    if (reason == LockReason.NotLocked || reason == LockReason.Unknown || reason == LockReason.Queued)
                    {

                        // This is a unique ID that will be updated after each successful update. If there is a failure to update and they retry
                        // then this Unique ID will be checked to prevent them from updating twice.
                        Guid UniqueTransactionID = Guid.NewGuid();


                        // Must run before the uploads. It refreshes entries in alHashCodes, which
                        // GetLineItemMasters later receives, and it sets the unit configuration
                        // and drawing serialize flags that stay in effect until they are reset
                        // after the uploads.
                        HashCodeChecks(alHashCodes, oQuote);

                        // Receives the service version and runs before either serialization below,
                        // so the quote's encoding can depend on the service it is sent to.
                        DowngradeQuoteToUseDefaultEncodingIfAppropriate(version, oQuote);

                        // Stays null unless the quote upload succeeds; on success it holds one key
                        // per chunk in upload order.
                        long[] arrQuoteChunkGUIDs = null;
                        // If the quote chunks fail to upload, nothing else is sent and rtc is set
                        // to Unsuccessful. The serialize flags are also not reset on that path.
                        if (ZipQuoteChunkNSaveToServer(ref arrQuoteChunkGUIDs, oQuote, xws, version))
                        {
                            LineItemMasterChunkIDList alLineItemMasterChunkIDList = new LineItemMasterChunkIDList();

                            // Lines keep uploading one by one even after one fails. The chunk ID
                            // list gets an entry only for lines uploaded while every earlier line
                            // had succeeded.
                            bool bLinesUploaded = ZipLineItemsChunkNSaveToServer(alLineItemMasterChunkIDList, oQuote, alHashCodes, xws, version);

                            // Called with true once all chunk uploads are finished and before the
                            // service calls that save from those chunks.
                            if (ChunkDisableCancel != null)
                            {
                                ChunkDisableCancel(true);
                            }

                            // A line that failed to upload fails the save, and the quote header is
                            // not saved without it. When no lines had to be uploaded, the line save
                            // call is skipped and counted as success, so the quote header is still
                            // saved.
                            if (!bLinesUploaded)
                            {
                                rtc = ReturnCodes.Unsuccessful;
                            }
                            else if (alLineItemMasterChunkIDList.Count > 0)
                            {
                                if (SetText != null)
                                {
                                    SetText(RemoteDataAccessResources.Strings.SavingLineItems);
                    
                                }

                                // Only the per-line chunk key lists go to the server here,
                                // serialized into one document and zipped for the service version.
                                // The line data itself was already sent as chunks.
                                rtc = xws.SaveCompressedLinesToServer(
                                    ZipDataPerServiceVersion(
                                        alLineItemMasterChunkIDList.GetSerialization(),
                                        ServiceType.QuoteService,
                                        version),
                                    oUser.UserID,
                                    oUser.MachineID,
                                    oQuote.QuotationID,
                                    ref sXML,
                                    UniqueTransactionID);
                                // sXML is decompressed whenever it holds anything, even on
                                // failure, so a server error reply reaches the caller in readable
                                // form. An empty reply on failure is left unchanged.
                                if (rtc == ReturnCodes.Success || (sXML != null && sXML.Length > 0))
                                {
                                    sXML = DecompressData(sXML);    // result is compressed
                                }
                            }
                            else
                            {
                                rtc = ReturnCodes.Success;
                            }

                            if (rtc == ReturnCodes.Success)
                            {
                                if (SetText != null)
                                {
                                    SetText(string.Format(RemoteDataAccessResources.Strings.SavingQuote, appConfig.SystemNameRetailQuoteSingularCaps));
                                }
                                string noEncText = "";
                                // A null version takes the SaveCompressedQuoteToServer4 branch.
                                // Only a known version below 2 uses the older call, which has no
                                // can-edit flag.
                                if (version != null && version < 2)
                                {
                                    // LastServerUpdate is sent as invariant text in yyyy-MM-dd
                                    // HH:mm:ss form, so the server always gets a 24-hour,
                                    // culture-independent timestamp, for example one ending in
                                    // 14:05:09 rather than 2:05:09 PM.
                                    rtc = xws.SaveCompressedQuoteToServer3(arrQuoteChunkGUIDs,
                                        oUser.UserID, oUser.MachineID, oQuote.QuotationID,
                                        oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", culture),
                                        ref sXML,
                                        noEncText,
                                        oQuote.Status,
                                        UniqueTransactionID,
                                        oQuote.QuoteNumber,
                                        UpdateQuoteStatus);
                                }
                                else
                                {
                                    // Editing between versions is allowed only when the
                                    // configuration enables it and the user passes the
                                    // CanEditQuoteWithoutRecertifying check. The && skips the
                                    // security check when the configuration is off.
                                    bool CanEditBetweenVersions = appConfig.AllowExternalCanEditQuoteWithoutRecertifying && 
                                        oUser.ValidateSecurity("CanEditQuoteWithoutRecertifying");
                                    rtc = xws.SaveCompressedQuoteToServer4(arrQuoteChunkGUIDs,
                                        oUser.UserID, oUser.MachineID, oQuote.QuotationID,
                                        oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", culture),
                                        ref sXML,
                                        noEncText,
                                        oQuote.Status,
                                        UniqueTransactionID,
                                        oQuote.QuoteNumber,
                                        UpdateQuoteStatus,
                                        CanEditBetweenVersions);
                                }

                                // Same rule as after the line save: a non-empty reply is
                                // decompressed even when the save failed.
                                if (rtc == ReturnCodes.Success || (sXML != null && sXML.Length > 0))
                                {
                                    sXML = DecompressData(sXML);    // result is compressed
                                }
                            }


                            // These resets run whenever the quote chunks went up, whether or not
                            // the line and quote saves succeeded. The next save therefore starts
                            // with cleared serialize flags and a cleared header change time.
                            oQuote.ResetUnitConfigurationSerialize();
                            oQuote.ResetUnitDrawingSerialize();
                            oQuote.LastQuoteHeaderChange = DateTime.MinValue;

                            if (rtc == ReturnCodes.Success)
                            {
                                // Attachment dirty bits are cleared only after a fully successful
                                // save, so a failed save leaves attachments marked for the next
                                // attempt.
                                oQuote.QuoteAttachments.ClearDirtyBits();
                            }
                        }
                        else
                        {
                            rtc = ReturnCodes.Unsuccessful;
                        }
                    }
                    else
                    {
                        rtc = ReturnCodes.QuoteLocked;
                        sXML = CreateQuoteLockedErrorMessage(oQuote.QuotationID,
                            reason, oQuote.Status);
                    }
                }
            }
            else
            {
                rtc = ReturnCodes.Failure;
            }
            return rtc;
        }

        /// <summary>
        /// Builds the reply XML for a locked quote. The root is ZALDETIAMessage with type
        /// usermessage; it holds messagedata/usermessage with the text, plus backgroundprocessing
        /// false and displaymessagetouser true as siblings of messagedata. Active shows the lock
        /// owner and time, InPlace and Processing show only the time, and any other reason shows
        /// its enum name.
        /// </summary>
        private string CreateQuoteLockedErrorMessage(Guid QuoteID, 
            LockReason lr, CommonLibrary.Quotation.QuoteStatus qs)
        {
            string userName = String.Empty;
            string time = String.Empty;
            if (GetLockUserNameAndTime(QuoteID, ref userName, ref time) == ReturnCodes.Success)
            {
                IFormatProvider culture = CultureInfo.InvariantCulture;
                // The server's invariant-format time is parsed and rewritten in the current
                // culture's default format for display. ParseExact throws if the server's string
                // does not match that pattern.
                time = DateTime.ParseExact(time, "yyyy-MM-dd HH:mm:ss", culture).ToString();
            }
            else
            {
                // When the lookup fails, both values become Not Found. The Active message shows
                // both, the InPlace and Processing message shows the time, and the default message
                // shows neither.
                userName = "Not Found";
                time = "Not Found";
            }
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("ZALDETIAMessage");
            writer.WriteAttributeString("type", "usermessage");
            writer.WriteStartElement("messagedata");
            writer.WriteStartElement("usermessage");
            switch (lr)
            {
                case LockReason.Active:
                    {
                        writer.WriteString(string.Format(RemoteDataAccessResources.Strings.ThisQuoteIsCurrentlyBeingModifiedBy,
                            userName, time));
                        break;
                    }
                case LockReason.InPlace:
                case LockReason.Processing:
                    {
                        writer.WriteString(string.Format(RemoteDataAccessResources.Strings.ThisQuoteIsLockedServersideAsItIsCurrentlyQueuedForProcessing, time));
                        break;
                    }
                default:
                    {
                        writer.WriteString(string.Format(RemoteDataAccessResources.Strings.ThisQuoteIsLockedWithAStatusOf, lr.ToString()));
                        break;
                    }
            }
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.WriteStartElement("backgroundprocessing");
            writer.WriteString("false");
            writer.WriteEndElement();
            writer.WriteStartElement("displaymessagetouser");
            writer.WriteString("true");
            writer.WriteEndElement();
            writer.WriteEndElement();
            // Flush and Close write the writer's buffered output into sb before it is read.
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Uploads every line item master GetLineItemMasters picks. When the copy-lines option is
        /// shown, it also uploads each line queued for deletion that is not already in that set.
        /// Each line is serialized, zipped for the service version and uploaded as chunks keyed by
        /// its LineItemMasterID, and lines that succeed are recorded in alList with their chunk
        /// keys in order. Returns false if any line failed.
        /// </summary>
        private bool ZipLineItemsChunkNSaveToServer(LineItemMasterChunkIDList alList,
            clsQuotation oQuote, ParadigmPlus.WebCommon.LineItemMasterHashCodeList alHashCodes,
            QuoteService QS, int? serviceVersion)
        {
            bool rtc = true;

            List<clsLineItemMaster> lstLIMs = oQuote.GetLineItemMasters(appConfig.UploadCustomerPricing, alHashCodes);
            if (appConfig.DisplayCopyLinesCheckBox)
            {
                foreach (clsLineItemMaster oLIM in oQuote.LineItemMasterListToDelete)
                {
                    // Contains stops a line that is both selected and queued for deletion from
                    // being uploaded twice.
                    if (!lstLIMs.Contains(oLIM))
                        lstLIMs.Add(oLIM);
                }
            }

            foreach (clsLineItemMaster oLineItemMaster in lstLIMs)
            {
                byte[] bData = ZipDataPerServiceVersion(
                    oLineItemMaster.GetSerialization(appConfig.UploadCustomerPricing),
                    ServiceType.QuoteService,
                    serviceVersion);

                long[] arlGUIDs = null;
                // The & evaluates the upload even when rtc is already false, so every line is
                // still sent, but rtc stays false from the first failure on.
                rtc = rtc & ZipBinaryDataChunkNSaveToServer(ref arlGUIDs,
                    bData,
                    QS, 
                    string.Format(RemoteDataAccessResources.Strings.UploadingLineNumber, oLineItemMaster.NumberForDisplay.ToString()),
                    oLineItemMaster.LineItemMasterID,
                    CompressedMessagesNQuotesTables.LineItemMaster);
                // arlGUIDs is read only when rtc is true, which means this line's upload succeeded
                // and filled it. After any failure, later lines are not recorded.
                if (rtc)
                {
                    LineItemMasterChunkID oLineItemMasterChunkID = new LineItemMasterChunkID();
                    oLineItemMasterChunkID.LineItemMasterID = oLineItemMaster.LineItemMasterID;
                    foreach (long l in arlGUIDs)
                        oLineItemMasterChunkID.Chunks.Add(l);
                    alList.Add(oLineItemMasterChunkID);
                }
            }
            return rtc;
        }

        /// <summary>
        /// Splits Data into CHUNK_SIZE pieces and inserts them one by one through
        /// InsertCompressedMessagesNQuotes, numbered from 1, all under TableIDKey and TableType.
        /// The first failed insert stops the loop and leaves arKeys as the caller passed it. On
        /// success arKeys is replaced with the keys in chunk order. Empty Data sends nothing and
        /// returns true with an empty key array.
        /// </summary>
        private bool ZipBinaryDataChunkNSaveToServer(ref long[] arKeys, byte[] Data,
            QuoteService QS,
            String sSetText, Guid TableIDKey,
            CompressedMessagesNQuotesTables TableType)
        {
            List<long> lKeys = new List<long>();

            bool retvalue = true;
            if (SetText != null)
            {
                SetText(sSetText);
            }

            int chunkMaxCount;
            if (ChunkMaxCount != null)
            {
                int rem = 0;
                // Both operands are integers, so the division truncates before it becomes a
                // double. With a chunk size of 1000, 2500 bytes gives 2 and reports 3, and 999
                // bytes gives 0 and reports 1. 2000 bytes also reports 3, although the loop sends
                // 2.
                double d = Data.Length / CHUNK_SIZE;
                if (d < 1.0)
                {
                    rem = 1;
                }
                else
                {
                    rem = (Convert.ToInt32(d) + 1);
                }

                chunkMaxCount = rem;
                ChunkMaxCount(chunkMaxCount);
            }
            int i = 0;
            int chunkSeq = 0;

            int iLength = Data.Length;
            int chunkSize = CHUNK_SIZE;

            // One buffer serves every full chunk and is refilled in place each pass. The last
            // chunk gets a new array of exactly the remaining length, for example 500 bytes for a
            // 2500-byte payload with 1000-byte chunks, so no leftover bytes from the previous
            // chunk are sent.
            byte[] chunkArray = new byte[chunkSize];
            while (i < iLength)
            {
                long chunkKey = 0;
                if (i + chunkSize > iLength)
                {
                    chunkSize = iLength - i;
                    chunkArray = new byte[chunkSize];
                }
                for (int j = 0; j < chunkSize; j++)
                    chunkArray[j] = Data[i + j];
                // ++chunkSeq numbers chunks from 1 upward. Together with the break below, the loop
                // stops at the first failed insert.
                retvalue = retvalue &
                    InsertCompressedMessagesNQuotes(ref chunkKey,
                    TableIDKey, TableType, ++chunkSeq,
                    chunkArray, QS);
                if (!retvalue)
                {
                    break;
                }

                lKeys.Add(chunkKey);
                // ChunkCount receives the running number of chunks stored so far.
                if (ChunkCount != null)
                {
                    ChunkCount(lKeys.Count);
                }
                i += chunkSize;
            }

            // On failure arKeys is not touched, so callers that start with null still see null.
            if (retvalue)
            {
                arKeys = new long[lKeys.Count];

                for (int j = 0; j < lKeys.Count; j++)
                {
                    arKeys[j] = lKeys[j];
                }
            }
            return retvalue;
        }

        /// <summary>
        /// Serializes the whole quote, zips it for the service version and uploads it in chunks
        /// keyed by QuotationID under the Quote table type. The keys come back through arKeys for
        /// the later quote save.
        /// </summary>
        private bool ZipQuoteChunkNSaveToServer(ref long[] arKeys, clsQuotation oQuote,
            QuoteService QS, int? serviceVersion)
        {
            bool blnRetVal = true;

            byte[] bData = ZipDataPerServiceVersion(
                oQuote.GetSerialization(false, appConfig.UploadCustomerPricing, false, true),
                ServiceType.QuoteService,
                serviceVersion);

            blnRetVal = ZipBinaryDataChunkNSaveToServer(ref arKeys,
                bData,
                QS,
                string.Format(RemoteDataAccessResources.Strings.UploadingQuote, appConfig.SystemNameRetailQuoteSingularCaps),
                oQuote.QuotationID,
                CompressedMessagesNQuotesTables.Quote);

            return blnRetVal;
        }

        /// <summary>
        /// Inserts one chunk for the current user and machine, and the service fills key with the
        /// new chunk's id. Any code other than Success becomes false, so the specific code is lost.
        /// </summary>
        private bool InsertCompressedMessagesNQuotes(ref long key, Guid tableID,
                                                    CompressedMessagesNQuotesTables type,
                                                    int chunkSeq, byte[] chunkData, 
                                                    QuoteService QS)
        {
            if (QS.InsertCompressedMessagesNQuotes3(ref key, oUser.UserID,
                oUser.MachineID, tableID, type, chunkSeq, chunkData) == WeltaRia.WebCommon.ReturnCodes.Success)
                return true;
            else
                return false;
        }


        /// <summary>
        /// Replaces the hash in each entry whose line is still in the quote and is locked or
        /// missing PK with that line's current HashCode; entries whose line is not found are left
        /// alone. When unit configuration hashing is on, configuration hashes are then checked with
        /// the server before drawing hashes, and each check sets serialize flags on the quote's
        /// lines.
        /// </summary>
        private void HashCodeChecks(LineItemMasterHashCodeList alHashCodes, clsQuotation oQuote)
        {
            foreach (LineItemMasterHashCode oLIMHashCode in alHashCodes)
            {
                clsLineItemMaster oLIM = oQuote.GetLineItemMaster(
                    oLIMHashCode.LineItemMasterID);
                if (oLIM != null)
                {
                    if (oLIM.IsLocked || oLIM.MissingPK)
                    {
                        oLIMHashCode.HashCode = oLIM.HashCode;
                    }
                }
            }
            if (appConfig.UseUnitConfigHashing)
            {
                CheckUnitConfigurationServerHash(oQuote, oUser.UserID, oUser.MachineID);
                CheckUnitDrawingServerHash(oQuote, oUser.UserID, oUser.MachineID);
            }

        }

        /// <summary>
        /// Adds the master's drawing hash, then each direct line item's, to alList when native
        /// drawing data and a non-empty hash exist and that hash and check digit pair is not
        /// already listed. New entries start with ServerHasHashCode false for the server to fill
        /// in. Child masters and nested line items are not visited here, though
        /// SetUnitDrawingSerialize recurses into both.
        /// </summary>
        private void CheckUnitDrawingServerHash(UnitDrawingHashCodeList alList,
            clsLineItemMaster oLIM,
            Guid userID, Guid machineID)
        {
            if (oLIM.SerializedDrawingPrimesNative != null && 
                oLIM.UnitDrawingHashCode != null &&
                oLIM.UnitDrawingHashCode.Length > 0)
            
            {
                if (!alList.ContainsHash(oLIM.UnitDrawingHashCode, oLIM.UnitDrawingHashCheckDigit))
                {
                    UnitDrawingHashCode oUDHashCode = new UnitDrawingHashCode();
                    oUDHashCode.HashCode = oLIM.UnitDrawingHashCode;
                    oUDHashCode.HashCodeCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                    oUDHashCode.ServerHasHashCode = false;
                    alList.Add(oUDHashCode);
                }
            }
            foreach (clsLineItem oLI in oLIM.LineItems)
            {
                if (oLI.SerializedDrawingPrimesNative != null &&
                    oLI.UnitDrawingHashCode != null &&
                    oLI.UnitDrawingHashCode.Length > 0)
                {
                    if (!alList.ContainsHash(oLI.UnitDrawingHashCode, oLI.UnitDrawingHashCheckDigit))
                    {
                        UnitDrawingHashCode oUDHashCode = new UnitDrawingHashCode();
                        oUDHashCode.HashCode = oLI.UnitDrawingHashCode;
                        oUDHashCode.HashCodeCheckDigit = oLI.UnitDrawingHashCheckDigit;
                        oUDHashCode.ServerHasHashCode = false;
                        alList.Add(oUDHashCode);
                    }
                }
            }
        }

        /// <summary>
        /// Collects drawing hashes from the quote's top-level masters, lets the server mark which
        /// ones it already holds, then sets each serialize flag from the answer. The order matters:
        /// the flags read the list only after DoCheckServerUnitDrawingHashCodes has updated it.
        /// </summary>
        private void CheckUnitDrawingServerHash(clsQuotation oQuote, Guid userID, Guid machineID)
        {
            UnitDrawingHashCodeList oUnitDrawingHashCodeList = new UnitDrawingHashCodeList();
            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                CheckUnitDrawingServerHash(oUnitDrawingHashCodeList, oLIM, userID, machineID);
            }

            //Here we send the serialized hashcode list and the server returns its hashcodelist
            //with values set for each hashcode
            DoCheckServerUnitDrawingHashCodes(ref oUnitDrawingHashCodeList, machineID, userID);

            //after return we loop thru the quote info and set the unitdrawing serialize attr
            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                SetUnitDrawingSerialize(oUnitDrawingHashCodeList, oLIM);
            }

        }
        /// <summary>
        /// A drawing is flagged to serialize exactly when the server does not report holding its
        /// hash and check digit. The rule is applied to the master, to its line items at every
        /// depth and to its child masters recursively.
        /// </summary>
        private void SetUnitDrawingSerialize(UnitDrawingHashCodeList alList, clsLineItemMaster oLIM)
        {
            oLIM.UnitDrawingSerialize = !alList.ServerHasHash(oLIM.UnitDrawingHashCode,
                oLIM.UnitDrawingHashCheckDigit);

            foreach (clsLineItem oLI in oLIM.LineItems)
            {
                SetLIUnitDrawingSerialize(alList, oLI);
            }

            foreach (clsLineItemMaster oChildLIM in oLIM.LineItemMasters)
            {
                SetUnitDrawingSerialize(alList, oChildLIM);
            }
        }

        /// <summary>
        /// Applies the same rule to a line item and, recursively, to its nested line items.
        /// </summary>
        private void SetLIUnitDrawingSerialize(UnitDrawingHashCodeList alList, clsLineItem oLI)
        {
            oLI.UnitDrawingSerialize = !alList.ServerHasHash(oLI.UnitDrawingHashCode,
                oLI.UnitDrawingHashCheckDigit);

            foreach (clsLineItem oLI2 in oLI.LineItems)
            {
                SetLIUnitDrawingSerialize(alList, oLI2);
            }
        }

        /// <summary>
        /// Configuration counterpart of the drawing check: collect hashes, let
        /// DoCheckServerUnitConfigHashCodes mark the ones the server holds, then set the flags, in
        /// that order.
        /// </summary>
        private void CheckUnitConfigurationServerHash(clsQuotation oQuote, Guid userID, Guid machineID)
        {
            UnitConfigurationHashCodeList oUnitHashCodeList = new UnitConfigurationHashCodeList();
            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                CheckUnitConfigurationServerHash(oUnitHashCodeList, oLIM, userID, machineID);
            }

            //Here we send the serialized hashcode list and the server returns its hashcodelist
            //with values set for each hashcode
            DoCheckServerUnitConfigHashCodes(ref oUnitHashCodeList, machineID, userID);

            //after return we loop thru the quote info and set the unitconfig serialize attr
            foreach (clsLineItemMaster oLIM in oQuote.LineItemMasters)
            {
                SetUnitConfigurationSerialize(oUnitHashCodeList, oLIM);
            }

        }
        /// <summary>
        /// Configuration flags are set on the master and on its child masters at every depth; line
        /// items are not visited.
        /// </summary>
        private void SetUnitConfigurationSerialize(UnitConfigurationHashCodeList alList, clsLineItemMaster oLIM)
        {
            oLIM.UnitConfigurationSerialize = !alList.ServerHasHash(oLIM.UnitConfigurationHashCode,
                oLIM.UnitConfigurationHashCheckDigit);

            foreach (clsLineItemMaster oChildLIM in oLIM.LineItemMasters)
            {
                SetUnitConfigurationSerialize(alList, oChildLIM);
            }
        }

        /// <summary>
        /// Collects the configuration hash of this master and, recursively, of every child master.
        /// Masters without native configuration data or with an empty hash are skipped, and each
        /// hash and check digit pair is listed once.
        /// </summary>
        private void CheckUnitConfigurationServerHash(UnitConfigurationHashCodeList alList,
            clsLineItemMaster oLIM, Guid userID, Guid machineID)
        {
            if (oLIM.UnitConfigurationNative != null && oLIM.UnitConfigurationHashCode != null
                && oLIM.UnitConfigurationHashCode.Length > 0)
            {
                if (!alList.ContainsHash(oLIM.UnitConfigurationHashCode,
                    oLIM.UnitConfigurationHashCheckDigit))
                {

                    UnitConfigurationHashCode oUCHashCode = new UnitConfigurationHashCode();
                    oUCHashCode.HashCode = oLIM.UnitConfigurationHashCode;
                    oUCHashCode.HashCodeCheckDigit = oLIM.UnitConfigurationHashCheckDigit;
                    oUCHashCode.ServerHasHashCode = false;
                    alList.Add(oUCHashCode);
                }

            }
            
            foreach (clsLineItemMaster oChildLIM in oLIM.LineItemMasters)
            {
                CheckUnitConfigurationServerHash(alList, oChildLIM, userID, machineID);
            }

        }


        #endregion
    }
}
