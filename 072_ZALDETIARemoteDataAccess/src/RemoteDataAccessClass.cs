/*
 * Partial RemoteDataAccess class that reaches remote quote and secure services to book, certify
 * and get lead times for quotes, to list, import and query client quotes, and to fetch or save
 * user data. Most members first call GetQuoteService for a QuoteService proxy and its version.
 * When that call fails, callers return AccessDenied, the code it set, or an empty result object.
 * Booking, Certify and LeadTime run the same steps: lock check, new Guid key, hash code checks,
 * encoding downgrade, quote chunk upload, line item chunk upload and a final service call, all
 * tied by that key. Many public wrappers lock the instance and, on InvalidSessionID, call
 * LoginUser and retry once.
 */
#region Using
using System;
using System.Data.SqlClient;
using System.Collections;
using ZALDETIA.ApplicationConfiguration;
using System.Web.Services;
using System.Web.Services.Protocols;
using ZALDETIA.User;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon;
using System.Globalization;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
#endregion 

namespace ZALDETIA.RemoteDataAccess
{
	public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
	{		
        #region Private Method Definitions
        /// <summary>
        /// Books a quote. It checks the lock, uploads the quote chunks, then the line item chunk id
        /// list, then calls the booking service, all under one new operation key. It returns
        /// AccessDenied when no quote service can be obtained. If another party holds the lock, it
        /// returns QuoteLocked and puts a lock message in booking.
        /// </summary>
        private ReturnCodes Booking(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string booking, LineItemMasterHashCodeList alHashCodes, bool UpdateQuoteStatus)
        {
            ReturnCodes rc;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS;

            // A false result skips everything and becomes AccessDenied below. On success QS is
            // ready and quoteServiceVersion may be null, which later version checks treat as no
            // downgrade.
            if (GetQuoteService(out QS, out int? quoteServiceVersion, out rc))
            {
                // Set before any upload, because every step below, from chunk saving to the final
                // booking call, goes through this same proxy.
                QS.Timeout = 200000;
                long[] arrQuoteChunkIDList = null;
                System.Guid gKey = new System.Guid();
                string sCompressedData = "";
                ZALDETIA.CommonLibrary.Quotation.LineItemMasterChunkIDList lineItemMasterChunkIDs;

                System.IFormatProvider invariant = System.Globalization.CultureInfo.InvariantCulture;

                //check lock status before saving quotation
                int iReason = 0;
                // If the lock query itself does not return Success, nothing is uploaded. rc then
                // keeps the value GetQuoteService stored and booking is left as passed in.
                if (this.IsQuoteLocked(oQuote.QuotationID, ref iReason) == ReturnCodes.Success)
                {
                    // The service reports the reason as an int, so it is cast to LockReason. Only
                    // NotLocked, LockedByCurrentUser and Active let the save go ahead.
                    LockReason iLockReason = (LockReason)iReason;
                    
                    //check locked.
                    if (iLockReason == LockReason.NotLocked || iLockReason == LockReason.LockedByCurrentUser || iLockReason == LockReason.Active)
                    {
                        //new key for booking operation
                        gKey = System.Guid.NewGuid();

                        //Check for mem usage of serialization ids
                        HashCodeChecks(alHashCodes, oQuote);

                        //Chunking...to eliminate timeouts on large quotes
                        //Check if QuoteService is version 14 or greater, otherwise block level compress will be skipped by this version while some other version of the same app does normal compress - this ultimately can cause corruption when blocks and shorts interleave alphabetically
                        DowngradeQuoteToUseDefaultEncodingIfAppropriate(quoteServiceVersion, oQuote);

                        // Fills arrQuoteChunkIDList through ref with the IDs of the uploaded quote
                        // chunks. Those IDs go to CompressedQuoteBook3 later. On false no server
                        // call follows, rc keeps its earlier value and the serialize resets are
                        // skipped.
                        if (ZipQuoteChunkNSaveToServer(ref arrQuoteChunkIDList, oQuote, QS, quoteServiceVersion))
                        {
                            //Serialize lineId's into chunks - this has to happen first because ZipLineItemsChunkNSaveToServer can/will omit items that already exist on server that were tasked for chunking
                            lineItemMasterChunkIDs = new ZALDETIA.CommonLibrary.Quotation.LineItemMasterChunkIDList();

                            //Send the complete LineItemMaster   
                            ZipLineItemsChunkNSaveToServer(lineItemMasterChunkIDs, oQuote, alHashCodes, QS, quoteServiceVersion);

                            // Called only when a handler is attached. It runs once both chunk
                            // uploads are done and before the two final server calls.
                            if (this.ChunkDisableCancel != null)
                                this.ChunkDisableCancel(true);

                            // An empty ID list skips the line save and sets rc to Success, so the
                            // quote is still sent. This happens for example when no line chunk was
                            // saved.
                            if (lineItemMasterChunkIDs.Count > 0)
                            {
                                if (this.SetText != null)
                                    SetText(RemoteDataAccessResources.Strings.SavingLineItems);

                                // The chunk ID list is serialized and zipped to suit the service
                                // version, then sent with the user, machine, quote and gKey. The
                                // same gKey ties this call to the quote call below. The reply text
                                // comes back through booking.
                                rc = QS.SaveCompressedLinesToServer(ZipDataPerServiceVersion(lineItemMasterChunkIDs.GetSerialization(), ServiceType.QuoteService, quoteServiceVersion), oUser.UserID, oUser.MachineID, oQuote.QuotationID, ref booking, gKey);
                                
                                // The reply is decompressed on success, and also on failure when
                                // the server sent text, so a server message reaches the caller in
                                // readable form.
                                if (rc == ReturnCodes.Success || (booking != null && booking.Length > 0))
                                    booking = this.DecompressData(booking);
                            }
                            else
                                rc = ReturnCodes.Success;
                            
                            //Send the quotation
                            if (rc == ReturnCodes.Success)
                            {  
                                if (this.SetText != null)
                                    SetText(string.Format(RemoteDataAccessResources.Strings.SavingQuote, this.appConfig.SystemNameRetailQuoteSingularCaps));

                                // Takes the quote chunk IDs and the same gKey. LastServerUpdate is
                                // sent as a fixed "yyyy-MM-dd HH:mm:ss" invariant string, so the
                                // text does not depend on the client's culture. This call
                                // overwrites booking with its own reply.
                                rc = QS.CompressedQuoteBook3(arrQuoteChunkIDList, oUser.UserID, oUser.MachineID, oQuote.QuotationID, oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", invariant), sCompressedData, ref booking, gKey, oQuote.QuoteNumber, UpdateQuoteStatus);

                                if (rc == ReturnCodes.Success || (booking != null && booking.Length > 0))
                                    booking = this.DecompressData(booking);
                            }

                            // Runs whenever the quote chunks were uploaded, whatever rc is at this
                            // point, so the quote's serialize state is cleared even after a failed
                            // line or quote save.
                            oQuote.ResetUnitConfigurationSerialize();
                            oQuote.ResetUnitDrawingSerialize();
                        }
                    }
                    else
                    {
                        //do not save. return error.
                        rc = ReturnCodes.QuoteLocked;
                        // booking is replaced by a message built from the quote ID, lock reason
                        // and quote status. Nothing is uploaded in this case.
                        booking = CreateQuoteLockedErrorMessage(oQuote.QuotationID, iLockReason, oQuote.Status);
                    }	
                }
            }
            else
            {
                // Whatever code GetQuoteService set is replaced here, so callers always see
                // AccessDenied when no proxy could be obtained.
                rc = ReturnCodes.AccessDenied;
            }

            return rc;
        }

        /// <summary>
        /// Certifies a quote with the same steps as Booking: lock check, new gKey, hash checks,
        /// encoding downgrade, quote chunk upload, line chunk upload, then CompressedQuoteCertify3.
        /// Server replies pass through certify. It returns AccessDenied without a proxy, and
        /// QuoteLocked with a lock message when the lock reason is not one of the three allowed
        /// ones.
        /// </summary>
        private ReturnCodes Certify(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string certify, LineItemMasterHashCodeList alHashCodes, bool UpdateQuoteStatus)
        {
            ReturnCodes rc;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS;

            if (GetQuoteService(out QS, out int? quoteServiceVersion, out rc))
            {

                // Set before the chunk uploads, since every service call in this method uses this
                // proxy.
                QS.Timeout = 200000;

                long[] arrQuoteChunkIDList = null;
                System.Guid gKey = new System.Guid();
                string strOutbound = "";
                ZALDETIA.CommonLibrary.Quotation.LineItemMasterChunkIDList lineItemMasterChunkIDs;

                System.IFormatProvider invariant = System.Globalization.CultureInfo.InvariantCulture;

                //check lock status before certifying quotation
                int iReason = 0;
                // When the lock query fails, the method skips all uploads and returns the rc left
                // by GetQuoteService.
                if (this.IsQuoteLocked(oQuote.QuotationID, ref iReason) == ReturnCodes.Success)
                {
                    LockReason iLockReason = (LockReason)iReason;
                
                    //check locked.
                    if (iLockReason == LockReason.NotLocked || iLockReason == LockReason.LockedByCurrentUser || iLockReason == LockReason.Active)
                    {
                        //new key for certify operation
                        gKey = System.Guid.NewGuid();

                        //Check for mem usage of serialization ids
                        HashCodeChecks(alHashCodes, oQuote);

                        //Chunking...to eliminate timeouts on large quotes
                        DowngradeQuoteToUseDefaultEncodingIfAppropriate(quoteServiceVersion, oQuote);

                        // The quote chunk IDs filled here are passed to CompressedQuoteCertify3. A
                        // false result skips both final calls and the serialize resets.
                        if (ZipQuoteChunkNSaveToServer(ref arrQuoteChunkIDList, oQuote, QS, quoteServiceVersion))
                        {
                            //Serialize lineId's into chunks - this has to happen first because ZipLineItemsChunkNSaveToServer can/will omit items that already exist on server that were tasked for chunking
                            lineItemMasterChunkIDs = new ZALDETIA.CommonLibrary.Quotation.LineItemMasterChunkIDList();

                            //Send the complete LineItemMaster
                            ZipLineItemsChunkNSaveToServer(lineItemMasterChunkIDs, oQuote, alHashCodes, QS, quoteServiceVersion); 

                            if (this.ChunkDisableCancel != null)
                                this.ChunkDisableCancel(true);
                    
                            // With no line chunk IDs the line save is skipped and rc is forced to
                            // Success, so certification still goes ahead.
                            if (lineItemMasterChunkIDs.Count > 0)
                            {
                                if (this.SetText != null)
                                    SetText(RemoteDataAccessResources.Strings.SavingLineItems);

                                rc = QS.SaveCompressedLinesToServer(ZipDataPerServiceVersion(lineItemMasterChunkIDs.GetSerialization(), ServiceType.QuoteService, quoteServiceVersion), oUser.UserID, oUser.MachineID, oQuote.QuotationID, ref certify, gKey);

                                // The server text is decompressed on success, and also on failure
                                // when text came back.
                                if (rc == ReturnCodes.Success || (certify != null && certify.Length > 0))
                                    certify = this.DecompressData(certify);
                            }
                            else
                                rc = ReturnCodes.Success;      

                            //Send the quotation
                            if (rc == ReturnCodes.Success)
                            {
                                if (this.SetText != null)
                                    SetText(string.Format(RemoteDataAccessResources.Strings.SavingQuote, appConfig.SystemNameRetailQuoteSingularCaps));

                                // Uses the same gKey as the line save. It overwrites certify with
                                // its reply, which is decompressed under the same rule as above.
                                rc = QS.CompressedQuoteCertify3(arrQuoteChunkIDList, oUser.UserID, oUser.MachineID, oQuote.QuotationID, oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", invariant), strOutbound, ref certify, gKey, oQuote.QuoteNumber, UpdateQuoteStatus);    
    
                                if (rc == ReturnCodes.Success || (certify != null && certify.Length > 0))
                                    certify = this.DecompressData(certify);
                            }

                            // Clears the quote's serialize state after any attempt that got past
                            // the quote chunk upload.
                            oQuote.ResetUnitConfigurationSerialize();
                            oQuote.ResetUnitDrawingSerialize();
                        }
                    }
                    else
                    {
                        //do not save. return error.
                        rc = ReturnCodes.QuoteLocked;
                        // Locked by someone else: certify holds the lock message and rc is
                        // QuoteLocked.
                        certify = CreateQuoteLockedErrorMessage(oQuote.QuotationID, iLockReason, oQuote.Status);
                    }	
                }
            }
            else
            {
                rc = ReturnCodes.AccessDenied;
            }

            return rc;
        } 
	
        /// <summary>
        /// Asks the server for a lead time with the same chunked save steps as Booking, ending in
        /// CompressedQuoteLeadTime2. Unlike Booking and Certify it takes no UpdateQuoteStatus flag.
        /// Replies pass back through leadtime, decompressed on success or whenever non-empty.
        /// </summary>
        private ReturnCodes LeadTime(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string leadtime, LineItemMasterHashCodeList alHashCodes)
        {
            ReturnCodes rc;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS;

            if (GetQuoteService(out QS, out int? quoteServiceVersion, out rc))
            {
                string strOutbound = "";

                System.IFormatProvider invariant = System.Globalization.CultureInfo.InvariantCulture;

                // Save Quote and Items.
                QS.Timeout = 200000;
                long[] arrQuoteChunkIDList = null;
                System.Guid gKey = new System.Guid();
                ZALDETIA.CommonLibrary.Quotation.LineItemMasterChunkIDList alLineItemMasterChunkIDs;

                //check lock status before leadtime operation
                int iReason = 0;
                // When the lock query does not return Success, the method returns the rc from
                // GetQuoteService and uploads nothing.
                if (this.IsQuoteLocked(oQuote.QuotationID, ref iReason) == ReturnCodes.Success)
                {
                    LockReason iLockReason = (LockReason)iReason;
                    
                    //check locked.
                    if (iLockReason == LockReason.NotLocked || iLockReason == LockReason.LockedByCurrentUser || iLockReason == LockReason.Active)
                    {
                        //new key for leadtime operation
                        gKey = System.Guid.NewGuid();

                        //Check for mem usage of serialization ids
                        HashCodeChecks(alHashCodes, oQuote);

                        //Chunking...to eliminate timeouts on large quotes
                        DowngradeQuoteToUseDefaultEncodingIfAppropriate(quoteServiceVersion, oQuote);

                        // When the quote chunks cannot be saved, the lead time request is not made
                        // and the serialize resets are skipped.
                        if (ZipQuoteChunkNSaveToServer(ref arrQuoteChunkIDList, oQuote, QS, quoteServiceVersion))
                        {
                            //Serialize lineId's into chunks - this has to happen first because ZipLineItemsChunkNSaveToServer can/will omit items that already exist on server that were tasked for chunking
                            alLineItemMasterChunkIDs = new ZALDETIA.CommonLibrary.Quotation.LineItemMasterChunkIDList();

                            //Send the complete LineItemMaster   
                            ZipLineItemsChunkNSaveToServer(alLineItemMasterChunkIDs, oQuote, alHashCodes, QS, quoteServiceVersion);

                            if (this.ChunkDisableCancel != null)
                                this.ChunkDisableCancel(true);

                            // An empty chunk ID list skips the line save and sets rc to Success,
                            // so the lead time call is still made.
                            if (alLineItemMasterChunkIDs.Count > 0)
                            {
                                if (this.SetText != null)
                                    SetText(RemoteDataAccessResources.Strings.SavingLineItems);

                                rc = QS.SaveCompressedLinesToServer(ZipDataPerServiceVersion(alLineItemMasterChunkIDs.GetSerialization(), ServiceType.QuoteService, quoteServiceVersion), oUser.UserID, oUser.MachineID, oQuote.QuotationID, ref leadtime, gKey);

                                if (rc == ReturnCodes.Success || (leadtime != null && leadtime.Length > 0))
                                    leadtime = this.DecompressData(leadtime);
                            }
                            else
                                rc = ReturnCodes.Success;
                            
                            //Send the quotation
                            if (rc == ReturnCodes.Success)
                            {
                                if (this.SetText != null)
                                    SetText(string.Format(RemoteDataAccessResources.Strings.SavingQuote, appConfig.SystemNameRetailQuoteSingularCaps));

                                // The last step uses the quote chunk IDs and the gKey from above.
                                // leadtime is overwritten by this reply.
                                rc = QS.CompressedQuoteLeadTime2(arrQuoteChunkIDList, oUser.UserID, oUser.MachineID, oQuote.QuotationID, oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", invariant), strOutbound, ref leadtime, gKey, oQuote.QuoteNumber);

                                if (rc == ReturnCodes.Success || (leadtime != null && leadtime.Length > 0))
                                    leadtime = this.DecompressData(leadtime);
                            }

                            // Reset after any attempt that got past the quote chunk upload,
                            // whatever the outcome.
                            oQuote.ResetUnitConfigurationSerialize();
                            oQuote.ResetUnitDrawingSerialize();
                        }
                    }
                    else
                    {
                        //do not save. return error.
                        rc = ReturnCodes.QuoteLocked;
                        // leadtime is replaced by the lock message built from quote ID, reason and
                        // status.
                        leadtime = CreateQuoteLockedErrorMessage(oQuote.QuotationID, iLockReason, oQuote.Status);
                    }	
                }
            }
            else
            {
                rc = ReturnCodes.AccessDenied;
            }

            return rc;
        } 

        /// <summary>
        /// Very old versions of the WSCs like to 'double compress' the quote and item chunks of data, on booking etc. - CR12
        /// This has the effect of accidatal downgrade, and corrupts the data.  To prevent this problem, if we detect that server is
        /// older than new-compression-version wsc, we need to downgrade the quote to use existing 8.7-style (pre CR12) UTF8 encoding
        /// so that WSC does not get confused and think it can double-compress when server is too old
        /// </summary>
        private void DowngradeQuoteToUseDefaultEncodingIfAppropriate(int? quoteServiceVersion, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote)
        {
            //if the server reports a version older than the new quote encoding (14),
            //we need to downgrade the quote to use normal encoding instead of new block-level UTF8 encoding.  
            if (quoteServiceVersion.HasValue && quoteServiceVersion.Value < 14)
            {
                //use normal encoding is best - not even UTF8
                quote.DowngradeToUseDefaultEncoding();
            }
        }

        /// <summary>
        /// Asks the quote service for the quotes of the given clients and returns only light copies
        /// holding header level data. alQuotes is replaced only when a proxy was obtained. Without
        /// one it is left as passed and the result is AccessDenied.
        /// </summary>
        private ReturnCodes ClientQuotes(System.Collections.ArrayList alClients, string QuoteNumber, System.Guid UserID, System.Guid MachineID, ref System.Collections.ArrayList alQuotes, bool AllQuotes)
        {
            ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote;
            ZALDETIA.RemoteDataAccess.sQuote.Clients[] arrClients = new ZALDETIA.RemoteDataAccess.sQuote.Clients[alClients.Count];
            ZALDETIA.RemoteDataAccess.sQuote.Clients oClient = new ZALDETIA.RemoteDataAccess.sQuote.Clients();
            int i = 0;

            // Each library Clients object is mapped to the proxy's Clients type, keeping only ID
            // and name. The position i matches the input order.
            foreach(ZALDETIA.CommonLibrary.Clients client in alClients)
            {
                oClient = new ZALDETIA.RemoteDataAccess.sQuote.Clients();
                oClient.ClientID = client.ClientID;
                oClient.ClientName = client.ClientName;
                arrClients.SetValue(oClient, i++);
            }

            var retVal = GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? serviceVersion,
                out var rc);
            if (retVal)
            {
                string[] arrSerializedQuotes = new string[0];
                rc = QS.ClientQuotes(arrClients, QuoteNumber, UserID, MachineID,
                    ref arrSerializedQuotes, AllQuotes);

                // Set before rc is checked, so a failed call or an empty reply still hands back an
                // empty list, not the caller's old one.
                alQuotes = new System.Collections.ArrayList();

                if (rc == ReturnCodes.Success && arrSerializedQuotes != null && arrSerializedQuotes.Length > 0)
                {
                    System.Collections.ArrayList alServerQuotes = new System.Collections.ArrayList();

                    foreach (string serializedQuote in arrSerializedQuotes)
                    {
                        ZALDETIA.CommonLibrary.Quotation.clsQuotation oServerQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
                        // Each string returned by the service is a full quote serialization loaded
                        // into its own quote object.
                        oServerQuote.LoadSerialization(serializedQuote);
                        alServerQuotes.Add(oServerQuote);
                    }

                    //copy only the header data of each server quote into a quote owned by the same user and machine
                    foreach (ZALDETIA.CommonLibrary.Quotation.clsQuotation oServerQuote in alServerQuotes)
                    {
                        // The copy gets a new PersonalInfoTag carrying the server quote's user and
                        // machine IDs. Line items and other body data are not copied.
                        oQuote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation(new ZALDETIA.CommonLibrary.Quotation.PersonalInfoTag() { gUserID = oServerQuote.PIT.gUserID, gMachineID = oServerQuote.PIT.gMachineID });
                        oQuote.QuotationID = oServerQuote.QuotationID;
                        oQuote.ClientID = oServerQuote.ClientID;
                        oQuote.QuotationName = oServerQuote.QuotationName;
                        oQuote.ProjectName = oServerQuote.ProjectName;
                        oQuote.XMLCertificate = oServerQuote.XMLCertificate;
                        oQuote.XMLAcknowledgement = oServerQuote.XMLAcknowledgement;
                        oQuote.UserQuoteNumber = oServerQuote.UserQuoteNumber;
                        oQuote.Status = oServerQuote.Status;

                        ZALDETIA.CommonLibrary.Quotation.clsQuoteHeader oQuoteHeader = new ZALDETIA.CommonLibrary.Quotation.clsQuoteHeader();
                        // A new header object is built around the server header's XML, so the copy
                        // does not share the server quote's header instance.
                        oQuoteHeader.QuoteHeaderXML = oServerQuote.QuoteHeader.QuoteHeaderXML;
                        oQuote.QuoteHeader = oQuoteHeader;

                        alQuotes.Add(oQuote);
                    }
                }
            }
            else
            {
                rc = ReturnCodes.AccessDenied;
            }

            return rc;
        }

        /// <summary>
        /// Asks the quote service to import one quote for the given user and machine. When no proxy
        /// is available, rc stays as GetQuoteService set it and no AccessDenied is substituted.
        /// </summary>
        private ReturnCodes ImportQuote(System.Guid QuoteID, System.Guid UserID, System.Guid MachineID)
        {
            ReturnCodes rc;

            if (GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out rc))
            {
                rc = QS.ImportQuote(QuoteID, UserID, MachineID);
            } 
                        
            return rc;
        } 
       
        /// <summary>
        /// Reads service addresses from m_LoginConfig and appConfig and builds arrServers. It
        /// throws when no remote server is configured.
        /// </summary>
        private void Init()
        {
            //Instantiate
            sSecureService = "";
            // All three addresses start empty, so sQuoteService stays empty when appConfig is
            // null.
            sQuoteService = "";
            sAutoLoaderService = "";

            //Get The Secure Services Site
            sSecureService = m_LoginConfig.SecureService;

            // The secure and autoloader addresses come from the login config and are copied as
            // they are, without any check.
            sAutoLoaderService = m_LoginConfig.AutoloaderService;
            
            // Note: appConfig may not be defined here so we must check for null.
            if (appConfig != null)
            {
                sQuoteService = appConfig.QuoteService;
            }

            //Instantiate
            arrServers = new System.Collections.ArrayList();

            //Add The Server Instance To The Collection
            if (m_LoginConfig.RemoteServer1 != null && m_LoginConfig.RemoteServer1.Length > 0)
                arrServers.Add(m_LoginConfig.RemoteServer1);

            // Servers 1 to 4 are added in order, and null or empty entries are skipped. Example:
            // only RemoteServer1 and RemoteServer3 set gives a list of two, in that order.
            if (m_LoginConfig.RemoteServer2 != null && m_LoginConfig.RemoteServer2.Length > 0)
                arrServers.Add(m_LoginConfig.RemoteServer2);

            if (m_LoginConfig.RemoteServer3 != null && m_LoginConfig.RemoteServer3.Length > 0)
                arrServers.Add(m_LoginConfig.RemoteServer3);
			
            if (m_LoginConfig.RemoteServer4 != null && m_LoginConfig.RemoteServer4.Length > 0) {
                arrServers.Add(m_LoginConfig.RemoteServer4);
            }

            // Leaves arrServers empty and throws when none of the four settings holds a value.
            if (arrServers.Count == 0)
                throw new RemoteDataAccessException("Config file has no remote servers. Set the RemoteServer1 setting.");

        } //sub : Init(void)

        /// <summary>
        /// Thin wrapper around the proxy call. Only a Success return code maps to true, and any
        /// other code maps to false.
        /// </summary>
        private bool InsertCompressedMessagesNQuotes(Guid key, Guid userID, Guid machineID, Guid quoteID, int chunkSeq, string chunkData, ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS)
        {
            return (QS.InsertCompressedMessagesNQuotes2(key, userID, machineID, quoteID, chunkSeq, chunkData) == WeltaRia.WebCommon.ReturnCodes.Success);
        }
        #endregion

        /// <summary>
		/// Gets quotes that are not yet integrated for the user
		/// </summary>
		/// <param name="UserID"></param>
		/// <param name="AllQuotes"></param>
		/// <returns></returns>
		private ArrayList GetQuotesNotIntegratedForUser(Guid UserID, bool AllQuotes, bool includeCertified)
		{
            // Locking the instance serializes this call with the other members that lock this
            // object.
            lock(this)
            {
                ArrayList alDecompressed = new ArrayList();
                string sCompressed;

                // Without a proxy, or when the service returns null, the empty list created above
                // is returned.
                if (this.GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out var rc))
                {                
                    // includeCertified selects the service method that also returns certified
                    // quotes.
                    if (includeCertified)
                        sCompressed = QS.GetQuotesNotIntegratedForUserInclCertified(UserID, AllQuotes);
                    else
                        sCompressed = QS.GetQuotesNotIntegratedForUser(UserID, AllQuotes);
                    
                    if (sCompressed != null)
                    {
                        // The reply is decompressed first, then parsed into an ArrayList of dealer
                        // integration entries.
                        alDecompressed = WeltaRia.WebCommon.QuotesDealerIntegrationData.LoadSerializationArray(this.DecompressData(sCompressed));
                    }
                }

                return alDecompressed;
            }
		}

		/// <summary>
		/// Gets quotes that are not yet integrated for the client
		/// </summary>
		/// <param name="ClientID"></param>
		/// <param name="AllQuotes"></param>
		/// <returns></returns>
		private ArrayList GetQuotesNotIntegratedForClient(Guid ClientID, bool AllQuotes, bool includeCertified)
		{
            // Same lock and the same empty result rules as the user variant, but the list is
            // filtered by client.
            lock(this)
            {
                ArrayList alDecompressed = new ArrayList();
                string sCompressed;

                if (this.GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out var rc))
                {
                    // includeCertified picks the variant that also returns certified quotes.
                    if (includeCertified)
                        sCompressed = QS.GetQuotesNotIntegratedForClientInclCertified(ClientID, AllQuotes);
                    else 
                        sCompressed = QS.GetQuotesNotIntegratedForClient(ClientID, AllQuotes);
                    
                    if (sCompressed != null)
                    {
                        // The compressed reply is decompressed and parsed into an ArrayList of
                        // dealer integration entries.
                        alDecompressed = WeltaRia.WebCommon.QuotesDealerIntegrationData.LoadSerializationArray(this.DecompressData(sCompressed));
                    }
                }

                return alDecompressed;
            }
		}
        #region IPKTestDataAccess Members
        /// <summary>
        /// Saves user pricing preferences to the server.
        /// </summary>
        /// <param name="userID"></param>
        /// <param name="marginAmt"></param>
        /// <param name="marginPct"></param>
        /// <param name="tax1"></param>
        /// <param name="tax2"></param>
        /// <param name="freightPct"></param>
        /// <param name="freightAmt"></param>
        /// <returns></returns>
        public ReturnCodes SaveUserPricingPreferences(System.Guid userID, float marginAmt, float marginPct, double tax1, double tax2, float freightPct, float freightAmt, float laborAmt, float laborPct, bool freightTaxable, bool laborTaxable, float cpcMarginAmt, float cpcMarginPct, ZALDETIA.CommonLibrary.Quotation.MarkupTypes pricingType, string disclaimer)
        {
            ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.AccessDenied;
            // On InvalidSessionID the user logs in again and the save is retried exactly once.
            // Any other failure is returned as it is.
            lock (this)
            {
                // The input object is built once and reused for the retry, so both attempts send
                // the same values.
                UserPricingPreferencesInputParams inputParams = new UserPricingPreferencesInputParams(userID, marginAmt,
                marginPct, tax1, tax2, freightPct, freightAmt, laborAmt, laborPct, freightTaxable, laborTaxable, cpcMarginAmt,
                cpcMarginPct, pricingType, disclaimer);
                UserPricingPreferencesOutputParams outputParams = null;
                // outputParams is filled by the private overload but is not returned to the
                // caller. Only rc leaves this method.
                rc = SaveUserPricingPreferences(inputParams, out outputParams);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = SaveUserPricingPreferences(inputParams, out outputParams);
                    }
                }
                return rc;
            }
        }

        private ReturnCodes SaveUserPricingPreferences(UserPricingPreferencesInputParams inputParams,
            out UserPricingPreferencesOutputParams outputParams)
        {
            outputParams = new UserPricingPreferencesOutputParams();
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS = null;
            int? serverSchemaVersion = -1;
            ReturnCodes rc = ReturnCodes.AccessDenied;
            // Without a proxy, rc keeps the code GetQuoteService set, and outputParams stays the
            // empty object created above.
            if (this.GetQuoteService(out QS, out serverSchemaVersion, out rc))
            {
                //check for compatibility.
                if (serverSchemaVersion < 5)
                {
                    // A null version compares as false in a nullable int comparison, so a server
                    // that reports no version is still called. Example: version 4 gives
                    // IncompatibleVersion, and version 5 or higher reaches the service.
                    rc = ReturnCodes.IncompatibleVersion;
                }
                else
                {
					string outputData = "";
                    // Parameters travel as one serialized string, and the reply string is loaded
                    // into a fresh output object whatever rc says.
                    rc = QS.SaveUserPricingPreferences(inputParams.GetSerialization(), out outputData);
					outputParams = new UserPricingPreferencesOutputParams();
                    outputParams.LoadSerialization(outputData);
                }
            }
            return rc;
        }
        
        /// <summary>
        /// Saves user discount codes settings to the server.
        /// </summary>
        /// <param name="userID"></param>
        /// <param name="discountCodes"></param>
        /// <param name="discountCodesContext"></param>
        /// <returns></returns>
        public ReturnCodes SaveUserDiscountCodes(System.Guid userID, ZALDETIA.CommonLibrary.NameValue.DiscountCodeList discountCodes, ZALDETIA.CommonLibrary.DiscountCodesContext discountCodesContext)
        {
            ReturnCodes rc = WeltaRia.WebCommon.ReturnCodes.AccessDenied;
            lock (this)
            {
                // The input is built once and sent unchanged on the retry after a fresh login.
                UserDiscountCodesInputParams inputParams = new UserDiscountCodesInputParams(userID, discountCodes,
                discountCodesContext);               
                UserDiscountCodesOutputParams outputParams = null;
                // The retry happens only on InvalidSessionID. A failed LoginUser returns its own
                // code without retrying.
                rc = SaveUserDiscountCodes(inputParams, out outputParams);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = SaveUserDiscountCodes(inputParams, out outputParams);
                    }
                }
                return rc;
            }
        }
        
        private ReturnCodes SaveUserDiscountCodes(UserDiscountCodesInputParams inputParams, out UserDiscountCodesOutputParams outputParams)
        {
            outputParams = new UserDiscountCodesOutputParams();
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS = null;
            int? serverSchemaVersion = -1;
            ReturnCodes rc = ReturnCodes.AccessDenied;
            if (this.GetQuoteService(out QS, out serverSchemaVersion, out rc))
            {
                //check for compatibility.
                if (serverSchemaVersion < 6)
                {
                    rc = ReturnCodes.IncompatibleVersion;
                }
                else
                {
					string outputData = "";
                    // The reply is loaded into a new output object no matter what code the service
                    // returns.
                    rc = QS.SaveUserDiscountCodes(inputParams.GetSerialization(), out outputData);
                    outputParams = new UserDiscountCodesOutputParams();
                    outputParams.LoadSerialization(outputData);
                }
            }
            return rc;
        }

        #endregion

        #region IDataAccess Members

        /// <summary>
        /// Retrieves 2 step company data from server.
        /// </summary>
        /// <param name="alTwoStepList"></param>
        /// <param name="alClients"></param>
        /// <returns></returns>
        public ReturnCodes FillTwoStepCompanyClass(ref WeltaRia.WebCommon.TwoStepCompanyDataList alTwoStepList, ZALDETIA.CommonLibrary.ClientsList alClients)
        {
            lock (this)
            {
                // Runs under the instance lock. On InvalidSessionID it logs in and retries once,
                // and a failed login returns the login code.
                ReturnCodes rc = this.FillTwoStepCompany(ref alTwoStepList, alClients);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = this.LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = this.FillTwoStepCompany(ref alTwoStepList, alClients);
                    }
                }
                return rc;
            }
        }

        /// <summary>
        /// Fills the user data, logging in again if the session has expired.
        /// </summary>
        /// <returns></returns>
        public ReturnCodes FillUserClass()
        {
            lock(this)
            {
                // Same single retry pattern: FillUser, then LoginUser and FillUser again only when
                // the session was invalid.
                ReturnCodes rc = this.FillUser();
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = FillUser();
                    }
                }
                return rc;
            }
        }

        /// <summary>
        /// Not retrieved remotely; always reports the list as already up to date.
        /// </summary>
        /// <param name="alList"></param>
        /// <returns></returns>
        public ReturnCodes FillClientsToUsersClass(ref ZALDETIA.CommonLibrary.NameValue.GuidGuidList alList)
        {
            return ReturnCodes.AlreadyUpToDate;
        }
        
        /// <summary>
        /// Fetches discounts for the user and client under the instance lock. It retries once after
        /// a fresh login when the first try reports InvalidSessionID.
        /// </summary>
        public ReturnCodes FillDiscountsClass(ref ZALDETIA.CommonLibrary.DiscountsList oA, System.Guid UserID, string Password, System.Guid ClientID, PKVendor vendor)
        {
            lock(this)
            {
                ReturnCodes rc = this.FillDiscounts(ref oA, UserID, Password, ClientID, vendor);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = this.FillDiscounts(ref oA, UserID, Password, ClientID, vendor);
                    }
                }
                return rc;
            }
        }

        /// <summary>
        /// Gets clients under user ID.
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="oA"></param>
        /// <returns></returns>		 
        public ReturnCodes FillClientsClass(ZALDETIA.CommonLibrary.ClientsList oA, System.Guid UserID, string Password, System.Guid ClientID, PKVendor vendor)
        {
            ReturnCodes rc = ReturnCodes.AccessDenied;
            lock (this)
            {
                // On InvalidSessionID it logs in and calls FillClients again. Any other code,
                // including a failed login, is returned as it is.
                rc = this.FillClients(oA, UserID, Password, ClientID, vendor);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = this.FillClients(oA, UserID, Password, ClientID, vendor);
                    }
                }
                return rc;
            }
        }
        
        /// <summary>
        /// Only adds the instance lock around DuplicatePONumber. There is no re-login or retry.
        /// </summary>
        public bool DuplicatePONumberClass(string PONumber, System.Guid ClientID)
        {
            lock(this)
            {
                return this.DuplicatePONumber(PONumber, ClientID);
            }
        }
		
        public FENMEROApplicationVersions ApplicationVersions
        {
            get
            {
                FENMEROApplicationVersions fenmeroAppVersions = new FENMEROApplicationVersions();

                // If the service is unavailable or its reply is empty, an empty
                // FENMEROApplicationVersions is returned.
                if (this.GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out var rc))
                {
                    // No version check is made here, and a null or empty reply leaves the new
                    // object unloaded.
                    var strSerializedFENMEROApplicationVersions = QS.GetApplicationVersion();

                    if (!string.IsNullOrEmpty(strSerializedFENMEROApplicationVersions))
                    {
                        fenmeroAppVersions.LoadSerialization(strSerializedFENMEROApplicationVersions);
                    }
                }

                return fenmeroAppVersions;
            }
        }

        /// <summary>
        /// Plain accessor for m_bServerAccessDisabled. The setter stores the value without any
        /// check.
        /// </summary>
        public bool ServerAccessDisabled
        {
            get
            {
                return m_bServerAccessDisabled;
            }
            set
            {
                m_bServerAccessDisabled = value;
            }
        }
        #endregion
        
        #region Query Methods
        /// <summary>
        /// Returns false when no proxy is available, so false may also mean the service could not
        /// be reached. It takes no lock and does not retry.
        /// </summary>
        public bool IsClientOnCreditHold(Guid ClientID)
        {
            bool ret = false;
            
            if (this.GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out var rc))
            {              
                ret = QS.IsClientOnCreditHold(ClientID);                 
            }      
            
            return ret;
        }

        /// <summary>
        /// Without a proxy the caller gets an empty status object. Otherwise the service's binary
        /// serialization is loaded into it.
        /// </summary>
        public ZALDETIA.CommonLibrary.Quotation.AllPOLineItemStatusIDsForQuote GetAllPOLineItemStatusIDsForQuote(Guid QuoteID)
        {
            ZALDETIA.CommonLibrary.Quotation.AllPOLineItemStatusIDsForQuote res = new ZALDETIA.CommonLibrary.Quotation.AllPOLineItemStatusIDsForQuote();
            if (this.GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out var rc))
            {
                res.LoadBinarySerialization(QS.GetAllPOLineItemStatusIDsForQuote(QuoteID));
            }
            return res;
        }

        public string GetPOOrderDate(string PONumber, Guid ClientID)
        {
			System.IFormatProvider invariant = System.Globalization.CultureInfo.InvariantCulture;
            // The fallback is the minimum DateTime formatted with the invariant culture. Callers
            // get that fixed string when no proxy is available.
            string sRes = DateTime.MinValue.ToString("yyyy-MM-dd", invariant);
            if (this.GetQuoteService(out ZALDETIA.RemoteDataAccess.sQuote.QuoteService QS, out int? quoteServiceVersion, out var rc))
            {
                // The service's string is returned as it is, with no parsing or culture
                // conversion.
                sRes = QS.GetPOOrderDate(PONumber,ClientID);
            }
            return sRes;
        }

        /// <summary>
        /// Determines if the given PO number is a duped number for the client
        /// </summary>
        /// <param name="PONumber"></param>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        public bool DuplicatePONumberClass(string PONumber, Guid ClientID, string QuoteNumber)
        {
            // Overload that also passes the quote number, run under the instance lock with no
            // retry.
            lock(this)
            {
                return this.DuplicatePONumber(PONumber, ClientID, QuoteNumber);
            }
        }
        #endregion

        #region IResourceSchedulingDataAccess Members

		/// <summary>
		/// Fills the shipping method list under the instance lock. On InvalidSessionID it logs in
		/// and tries once more.
		/// </summary>
		public ReturnCodes FillShippingMethodsClass(ref ZALDETIA.CommonLibrary.Scheduling.ShippingMethodList alList)
		{
            lock(this)
            {
                ReturnCodes rc = this.FillShippingMethods(ref alList);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = this.FillShippingMethods(ref alList);
                    }
                }
                return rc;
            }
		}
        #endregion

        #region Service Call Methods
        /// <summary>
        /// Takes no instance lock. On InvalidSessionID it calls LoginUser and retries
        /// FillDiscountCodesP once, and a failed login returns the login code.
        /// </summary>
        public ReturnCodes FillDiscountCodes(ref ZALDETIA.CommonLibrary.NameValue.DiscountCodeList alDiscountCodeList)
        {
            ReturnCodes rc = this.FillDiscountCodesP(ref alDiscountCodeList);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = FillDiscountCodesP(ref alDiscountCodeList);

                }
            }
            return rc;
        }

		/// <summary>
		/// Uses the secure services proxy, not the quote service. It replaces the caller's list
		/// with an empty one before the call, so any failure leaves the list empty.
		/// </summary>
		private ReturnCodes FillDiscountCodesP(ref ZALDETIA.CommonLibrary.NameValue.DiscountCodeList alDiscountCodeList)
		{
			string compressed = "";
			alDiscountCodeList = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();


            // When no secure services proxy is available, rc is whatever GetSecureServices set and
            // the list stays empty.
            if (this.GetSecureServices(out ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices SS, out int? serverSchemaVersion, out var rc))
			{   
				rc = SS.GetDiscountCodes(ref compressed);   
   
				if (rc == ReturnCodes.Success)
				{
					// Only a Success reply is decompressed and loaded, so a failed reply is never
					// parsed.
					compressed = DecompressData(compressed);
					alDiscountCodeList.LoadSerialization(compressed);
				}
			}
			
			return rc; 
        }

        #region Customer Items

        /// <summary>
        /// No instance lock is taken here. It re-logs in once on InvalidSessionID and then
        /// retries.
        /// </summary>
        public ReturnCodes FillCustomerPriceItems(ref ZALDETIA.CommonLibrary.CustomerPriceItemList alCustomerPriceItems)
        {
            // If LoginUser fails, its code is returned and the fill is not tried again.
            ReturnCodes rc = this.FillCustomerPriceItemsP(ref alCustomerPriceItems);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = FillCustomerPriceItemsP(ref alCustomerPriceItems);

                }
            }
            return rc;
        }
         #endregion
        #endregion
	}
}
