/*
 * Downloads a quote from the server in compressed chunks, signs the user in, finds a reachable
 * server, and wraps the message, related-quote and order calls of the quote service. Most service
 * calls first get a proxy from GetQuoteService or GetSecureServices, then read or write a list of
 * chunk ids, moving Base64 text that is appended into one zip stream. The public wrappers lock the
 * instance, and when a call returns BadUserNameOrPassword they run LoginUser and retry it once.
 * Sign-in fills the shared oUser record, whose UserID, MachineID and SessionCookie the later calls
 * reuse. FindBestServer reorders the shared arrServers list so that the server that answered is at
 * index 0.
 */
using System;
using System.Collections;
using System.Globalization;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess.sQuote;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.WebCommon.Encryption;
using System.IO;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using System.Net;
using System.Threading;
using System.Collections.Generic;
using ZALDETIA.UpdatePKBusinessLogic;
using System.Web.Services.Protocols;
using ReturnCodes = WeltaRia.WebCommon.ReturnCodes;

namespace ZALDETIA.RemoteDataAccess
{
    public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
    {
        #region IRemoteDataAccess Implementation

        /// <summary>
        /// Builds oQuote in one of two ways, chosen by SeperateCallsForEachLine. In the first, the
        /// quote header arrives as chunks under a server lock, and each line item master is
        /// downloaded on its own worker thread, with at most ten started at first. In the second, a
        /// single initialize call returns chunk ids that cover the header and the requested lines.
        /// Both ways then move lines flagged Deleted out of LineItemMasters. oQuote is replaced
        /// only when every chunk downloads successfully.
        /// </summary>
        private ReturnCodes GetQuoteFromServerUdatesOnlyP(Guid QuoteID, ref clsQuotation oQuote, ref string sErrorXML, bool LoadAllLines, Guid[] alLineItems,
            string QuoteDrawingSerialization, string UnitConfigurationSerialization, AttachmentHashCodeList HashCodeList)
        {
            // Monitor locks are reentrant, so the nested lock(this) in helpers such as
            // GetAllMessagesP does not deadlock on the same thread.
            lock (this)
            {
                ReturnCodes rc;
                QuoteService qs;
                int? serverVersion;

                // When no proxy can be obtained, the rc set by GetQuoteService is returned
                // unchanged and oQuote is left as the caller passed it.
                if (GetQuoteService(out qs, out serverVersion, out rc))
                {
                    if (qs.SeperateCallsForEachLine())
                    {
                        // The server fills newlocks with one id per compressed header chunk, and
                        // each id is then fetched in turn.
                        Guid[] newlocks = null;
                        MemoryStream msZippedQuoteSerial = new MemoryStream();
                        int progress = 0;

                        // These comparison objects are loaded from the caller's serializations and
                        // shared by reference with every worker thread through its parameter
                        // object.
                        QuoteUnitConfigurationComparison ConfComparison = new QuoteUnitConfigurationComparison();
                        QuoteUnitDrawingComparison DrawingComparison = new QuoteUnitDrawingComparison();
                        ConfComparison.LoadSerialization(UnitConfigurationSerialization);
                        DrawingComparison.LoadSerialization(QuoteDrawingSerialization);

                        // With LoadAllLines the server receives an empty array, which it replaces
                        // by ref with the ids of the lines it loaded. Otherwise null is sent.
                        Guid[] lineItemMastersLoadedToServer = LoadAllLines ? new Guid[0] : null;

                        try
                        {
                            rc = qs.InitializeQuotePackageKeepLock3(ref newlocks, oUser.UserID, oUser.MachineID, QuoteID, ref sErrorXML, true, HashCodeList.GetSerialization(), appConfig.RoundPricesBeforeStoring, appConfig.PercentRoundingPrecision,
                                ref lineItemMastersLoadedToServer);
                            if (LoadAllLines)
                            {
                                // From here on, the server's id list replaces whatever list the
                                // caller passed.
                                alLineItems = lineItemMastersLoadedToServer;
                            }
                            if (ChunkMaxCount != null)
                            {
                                // The progress total is one step per line plus one for the header.
                                // For example, 4 lines give 5, and a null list gives 1.
                                ChunkMaxCount((alLineItems == null) ? 1 : alLineItems.Length + 1);
                            }
                            // Nothing is downloaded unless the server succeeded and returned at
                            // least one chunk id. Otherwise rc goes straight to the deletion step.
                            if (rc == ReturnCodes.Success && newlocks != null && newlocks.Length > 0)
                            {
                                string compressedQuote = "";
                                // Chunks are appended in the order the server listed them, because
                                // together they form one zip stream. The first failed chunk stops
                                // the loop and leaves rc set to the failure.
                                for (int i = 0; i < newlocks.Length; i++)
                                {
                                    compressedQuote = "";
                                    rc = qs.GetCompressedQuotePackage(newlocks[i], oUser.UserID, oUser.MachineID, QuoteID, ref compressedQuote);

                                    if (rc != ReturnCodes.Success)
                                    {
                                        break;
                                    }

                                    byte[] databyte;
                                    // Each chunk arrives as Base64 text and is decoded before it
                                    // is appended to the buffer.
                                    databyte = System.Convert.FromBase64String(compressedQuote);
                                    msZippedQuoteSerial.Write(databyte, 0, databyte.Length);

                                    if (ChunkCount != null)
                                    {
                                        progress++;
                                        ChunkCount(progress);
                                    }
                                }

                                if (rc == ReturnCodes.Success)
                                {
                                    // The whole buffer is unzipped, turned into text and
                                    // deserialized into a new quotation, which replaces the
                                    // caller's oQuote.
                                    oQuote = new clsQuotation();
                                    oQuote.LoadSerialization(Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(Zip.UnZipDataByte(msZippedQuoteSerial.ToArray())));
                                }

                                List<Thread> threadPool;
                                List<Thread> stdtsk;
                                List<ThreadedLIMDownloadParameter> stparams;
                                // threadPool holds started threads and is capped at ten only while
                                // threads are first being created. stdtsk and stparams hold
                                // waiting threads and their parameters at matching positions.
                                int threadPoolMax = 10;
                                threadPool = new List<Thread>(threadPoolMax);
                                stdtsk = new List<Thread>();
                                stparams = new List<ThreadedLIMDownloadParameter>();

                                // Records threads that have already finished, so each completion
                                // advances progress and starts a waiting thread just once.
                                List<Thread> processedThreads = new List<Thread>(alLineItems.GetLength(0));
                                List<clsLineItemMaster> outputList = new List<clsLineItemMaster>(alLineItems.GetLength(0));


                                // Each line gets its own thread and parameter object. All
                                // parameters share outputList, into which the threads put the
                                // downloaded line item masters.
                                foreach (Guid limid in alLineItems)
                                {
                                    ThreadedLIMDownloadParameter param = new ThreadedLIMDownloadParameter();
                                    param.LimID = limid;
                                    param.ReturnCode = rc;
                                    param.QS = qs;
                                    param.ResultingLIMs = outputList;
                                    param.QUCC = ConfComparison;
                                    param.QUDC = DrawingComparison;
                                    param.QuoteID = oQuote.QuotationID;
                                    Thread tsk = new Thread(ThreadedDownloadLineItemMasterData);
                                    // The first ten threads start at once and the rest wait. For
                                    // example, 25 lines start 10 threads and queue 15.
                                    if (threadPool.Count < threadPoolMax)
                                    {
                                        threadPool.Add(tsk);
                                        tsk.Start(param);
                                    }
                                    else
                                    {
                                        stdtsk.Add(tsk);
                                        stparams.Add(param);
                                    }
                                }
                                bool bRunning = true;
                                // Polls every 500 ms until no unprocessed thread in threadPool is
                                // alive. Because threadPool.Count is read again on every pass, a
                                // thread promoted from the queue is checked later in the same
                                // pass. If it is still alive it keeps the loop going, and if it
                                // has finished it promotes the next one.
                                while (bRunning)
                                {
                                    System.Threading.Thread.Sleep(500);
                                    bRunning = false;
                                    for (int i = 0; i < threadPool.Count; i++)
                                    {
                                        Thread tsk = (Thread)threadPool[i];
                                        if (processedThreads.Contains(tsk))
                                        {
                                            continue;
                                        }
                                        if (tsk.IsAlive)
                                        {
                                            //this would be our check to see if we are finished running all our threads
                                            bRunning = true;
                                        }
                                        else
                                        {
                                            processedThreads.Add(tsk);
                                            if (ChunkCount != null)
                                            {
                                                progress++;
                                                ChunkCount(progress);
                                            }
                                            if (stdtsk.Count > 0)
                                            {
                                                // The promoted thread and its parameter are taken
                                                // from the front of both queues together, which
                                                // keeps them paired.
                                                threadPool.Add(stdtsk[0]);
                                                stdtsk[0].Start(stparams[0]);
                                                stdtsk.RemoveAt(0);
                                                stparams.RemoveAt(0);
                                            }
                                        }
                                    }
                                }
                                // Threads finish in any order, so lines are added in the order of
                                // alLineItems by matching LineItemMasterID. An id with no
                                // downloaded result is skipped.
                                if (rc == ReturnCodes.Success)
                                {
                                    foreach (Guid g in alLineItems)
                                    {
                                        foreach (clsLineItemMaster l in outputList)
                                        {
                                            if (l.LineItemMasterID == g)
                                            {
                                                oQuote.LineItemMasters.Add(l);
                                                break;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // Rethrows to the caller, and the finally block below still releases
                            // the server lock.
                            throw ex;
                        }
                        finally
                        {
                            // Releases the lock that InitializeQuotePackageKeepLock3 took, whether
                            // or not the download worked. If the session has expired, it signs in
                            // again, copies the new session id into the SOAP header and unlocks
                            // once more. The result of that second unlock is not checked.
                            msZippedQuoteSerial.Close();
                            if (qs.UnlockQuote(oUser.UserID, QuoteID) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
                            {
                                LoginUser();
                                qs.ZALDETIASoapHeaderValue.SessionID = oUser.SessionCookie.SessionID;
                                qs.UnlockQuote(oUser.UserID, QuoteID);
                            }
                        }
                    }
                    else
                    {
                        Guid[] newlocks = null;
                        MemoryStream msZippedQuoteSerial = new MemoryStream();

                        try
                        {

                            // Servers before version 10 get InitializeQuotePackage8, which has no
                            // LoadAllLines argument. A null serverVersion makes this comparison
                            // false under C# lifted operators, so it goes to
                            // InitializeQuotePackage9.
                            if (serverVersion < 10)
                            {
                                rc = qs.InitializeQuotePackage8(ref newlocks, oUser.UserID, oUser.MachineID, QuoteID, ref sErrorXML, alLineItems, QuoteDrawingSerialization, UnitConfigurationSerialization, HashCodeList.GetSerialization(), appConfig.RoundPricesBeforeStoring, appConfig.PercentRoundingPrecision);
                            }
                            else
                            {
                                rc = qs.InitializeQuotePackage9(ref newlocks, oUser.UserID, oUser.MachineID, QuoteID, ref sErrorXML, LoadAllLines, alLineItems, QuoteDrawingSerialization, UnitConfigurationSerialization, HashCodeList.GetSerialization(), appConfig.RoundPricesBeforeStoring, appConfig.PercentRoundingPrecision);
                            }

                            // In this path the progress total is simply the number of chunks the
                            // server announced.
                            if (ChunkMaxCount != null && newlocks != null)
                            {
                                ChunkMaxCount(newlocks.Length);
                            }

                            if (rc == ReturnCodes.Success && newlocks != null && newlocks.Length > 0)
                            {
                                string compressedQuote = "";
                                for (int i = 0; i < newlocks.Length; i++)
                                {
                                    compressedQuote = "";
                                    rc = qs.GetCompressedQuotePackage(newlocks[i], oUser.UserID, oUser.MachineID, QuoteID, ref compressedQuote);

                                    if (rc != ReturnCodes.Success)
                                    {
                                        break;
                                    }

                                    byte[] databyte;
                                    databyte = System.Convert.FromBase64String(compressedQuote);
                                    msZippedQuoteSerial.Write(databyte, 0, databyte.Length);

                                    if (ChunkCount != null)
                                    {
                                        // Reports the zero-based chunk index, so the values run
                                        // from 0 to one less than the chunk count.
                                        ChunkCount(i);
                                    }
                                }

                                if (rc == ReturnCodes.Success)
                                {
                                    oQuote = new clsQuotation();
                                    oQuote.LoadSerialization(Zip.GetStringForDefaultOrUTF8WithBOMEncodedBinaryData(Zip.UnZipDataByte(msZippedQuoteSerial.ToArray())));

                                    // After deserialization, each line's unit configuration is
                                    // fixed up before the quote is handed back.
                                    foreach (clsLineItemMaster lim in oQuote.LineItemMasters)
                                    {
                                        lim.EnsureUnitConfigurationFixed();
                                    }
                                }
                            }
                        }
                        finally
                        {
                            msZippedQuoteSerial.Close();
                        }
                    }

                    // Runs after either branch, but only when a quote exists and every step
                    // succeeded.
                    if (rc == ReturnCodes.Success && oQuote != null)
                    {
                        // Remove all LIM's which were deleted from the list of LIM's
                        // but which were added to the list of LIM's to delete via
                        // deserializeation
                        foreach (clsLineItemMaster l in oQuote.LineItemMasters)
                        {
                            if (l.Deleted)
                            {
                                oQuote.AddLineItemMasterToDeleteList(l);
                            }
                        }
                        // Removal happens in a second loop so that LineItemMasters is not changed
                        // while the first loop is still enumerating it.
                        foreach (clsLineItemMaster l in oQuote.LineItemMasterListToDelete)
                        {
                            oQuote.LineItemMasters.Remove(l);
                        }

                        // When no lines remain and the flag is false, the server is asked whether
                        // the quote still has lines that have not been ordered. The quote id goes
                        // out in a serialized parameter object and the answer comes back in the
                        // same object. On failure the flag keeps its value.
                        if (oQuote.LineItemMasterCount() == 0 && !oQuote.HasLinesThatHaveNotBeenOrdered)
                        {
                            QuoteServicesParamObject p = new QuoteServicesParamObject(oQuote.QuotationID);
                            String outParam = p.GetSerialization();

                            if (qs.GetInfoForQuoteWithNoChangedLines(ref outParam) == WeltaRia.WebCommon.ReturnCodes.Success)
                            {
                                p.LoadSerialization(outParam);
                                oQuote.HasLinesThatHaveNotBeenOrdered = p.QuoteHasLinesThatHaveNotBeenOrdered;
                            }
                        }
                    }
                }
                return rc;
            }
        }
        /// <summary>
        /// From host version 8 on, this signs in through a key exchange: the client sends its
        /// public key, receives the server's public key and a key id, and sends its credentials
        /// encrypted with those keys. Older hosts use the plain call in AuthUserOld.
        /// </summary>
        // The two-argument form AuthenticateUser calls: the application is not named.
        private ReturnCodes AuthUser(IASIProgressCallback2 progress, string authenticationKey)
        {
            return AuthUser(progress, authenticationKey, AuthApplications.NotSpecified);
        }

        /// <summary>
        /// Any exception, or a secure service that cannot be reached, becomes
        /// BadUserNameOrPassword. An empty reply from AuthenticateUserAppVersioned leaves rc as
        /// GetSecureServices set it.
        /// </summary>
        private ReturnCodes AuthUser(IASIProgressCallback2 progress, string authenticationKey, AuthApplications authenticatingApp)
        {
            ReturnCodes rc;

            try
            {
                SecureServices ss;
                int? hostVersion;

                if (GetSecureServices(out ss, out hostVersion, out rc, progress, true))
                {
                    // Gives the sign-in call a 20 second timeout on this proxy.
                    ss.Timeout = 20000;
                    // A null hostVersion makes this comparison false, so a host with an unknown
                    // version takes the key-exchange path.
                    if (hostVersion < 8)
                    {
                        rc = AuthUserOld(progress, authenticationKey, authenticatingApp);
                    }
                    else
                    {
                        // A fresh asymmetric key pair is created for every sign-in, and its public
                        // half is sent in the exchange.
                        AsymmetricServerAndClientKeys keys = new AsymmetricServerAndClientKeys(new WeltaRia.WebCommon.Encryption.AsymmetricKeyContainer());

                        KeyExchangeOutputParams keryExchangeOutput = ExchangeKeysWithServer(ss, keys.ClientKeys.PublicKey);
                        // Without the server's public key the credentials cannot be encrypted, so
                        // this aborts. The catch below turns that into BadUserNameOrPassword.
                        if (keryExchangeOutput == null)
                        {
                            throw new Exception("Unable to obtain the public key from the server");
                        }

                        keys.ServerPublicKey = keryExchangeOutput.ServerPublicKey;

                        AuthenticateUserAppInputParams inParams = new AuthenticateUserAppInputParams();

                        inParams.Password = oUser.Password;
                        inParams.UserName = oUser.UserName;
                        inParams.MachineID = oUser.MachineID;
                        inParams.AuthenticationKey = authenticationKey;
                        inParams.KeyID = keryExchangeOutput.KeyID;
                        inParams.Application = authenticatingApp;
                        inParams.Salt = oUser.Salt;
                        inParams.HashedPassword = oUser.HashedPassword;
                        // True from host version 12 on and when the version is null. For example,
                        // 11 gives false and 12 gives true.
                        inParams.UseUTF8Encoding = !(hostVersion < 12);

                        // The input parameters are serialized with the key set, so the credentials
                        // are encrypted with the server's public key and the key id identifies
                        // that exchange.
                        string outParamsSerialization = ss.AuthenticateUserAppVersioned(inParams.GetSerialization(keys));
                        if (!string.IsNullOrEmpty(outParamsSerialization))
                        {
                            AuthenticateUserAppOutputParams outParams = new AuthenticateUserAppOutputParams();

                            outParams.LoadSerialization(outParamsSerialization);

                            if (outParams.ReturnCode == ReturnCodes.Success)
                            {
                                oUser.LastUpdate = outParams.LastUpdate;
                                oUser.UserID = outParams.UserID;
                                oUser.SessionCookie = new SessionCookie();
                                oUser.SessionCookie.SessionID = outParams.Session.SessionID;
                                // The session encryption key arrives encrypted with the client's
                                // public key and is decrypted here with the client's private key.
                                oUser.SessionCookie.EncryptionKey = keys.ClientKeys.Engine.Decrypt(new Data(outParams.Session.EncryptionKey), keys.ClientKeys.PrivateKey).Bytes;
                                // Stores the clock offset as the server's timestamp minus the
                                // local UTC time. A server 5 seconds ahead gives +5 s.
                                oUser.SessionCookie.SetKeys(keys, keryExchangeOutput.ServerTimestamp - DateTime.UtcNow);
                                oUser.Manufacturer = outParams.Manufacturer;
                                oUser.PasswordExpirationDate = outParams.PasswordExpirationDate;
                                oUser.TwoStepMarkupAmt = outParams.TwoStepMarkupAmt;
                                oUser.TwoStepMarkupPct = outParams.TwoStepMarkupPct;
                                oUser.Custom6 = outParams.Custom6;
                                // The salt and hashed password returned by the server replace the
                                // cached values, and they are sent again on the next sign-in.
                                oUser.Salt = outParams.Salt;
                                oUser.HashedPassword = outParams.HashedPassword;
                                // Even after a successful sign-in, the result can still become
                                // PasswordExpired or SuccessButPasswordAboutToExpire.
                                return AuthUserVerification(oUser);
                            }
                            else
                            {
                                return outParams.ReturnCode;
                            }
                        }
                    }
                }
                else
                {
                    rc = ReturnCodes.BadUserNameOrPassword;
                }
            }
            catch (Exception ex)
            {
                // Network failures and credential failures both end up as BadUserNameOrPassword
                // here, with the exception text shown through the progress callback.
                Progress.SetText(progress, RemoteDataAccessResources.Strings.FailedToConnect);
                Progress.SetText(progress, ex.Message);
                rc = ReturnCodes.BadUserNameOrPassword;
            }

            return rc;
        }

        /// <summary>
        /// Public form that finds its own secure service without a progress callback. It returns
        /// null when no service can be reached.
        /// </summary>
        public KeyExchangeOutputParams ExchangeKeysWithServer(Asymmetric.PublicKey publicClientKey)
        {
            ReturnCodes rc;
            SecureServices ss;
            int? hostVersion;

            if (GetSecureServices(out ss, out hostVersion, out rc, null, true))
            {
                return ExchangeKeysWithServer(ss, publicClientKey);
            }

            return null;
        }

        /// <summary>
        /// Returns null on an empty reply or a non-success return code, so every caller must check
        /// for null.
        /// </summary>
        private KeyExchangeOutputParams ExchangeKeysWithServer(SecureServices ss, Asymmetric.PublicKey publicClientKey)
        {
            KeyExchangeInputParams inParams = new KeyExchangeInputParams();
            inParams.ClientPublicKey = publicClientKey;

            string keyExchangeSerializedOutput = ss.KeyExchange(inParams.GetSerialization());
            if (keyExchangeSerializedOutput != null && keyExchangeSerializedOutput.Length > 0)
            {
                KeyExchangeOutputParams keyExchangeOutput = new KeyExchangeOutputParams(keyExchangeSerializedOutput);

                if (keyExchangeOutput.ReturnCode == ReturnCodes.Success)
                {
                    return keyExchangeOutput;
                }
            }

            return null;
        }

        /// <summary>
        /// Legacy sign-in that sends plain credentials in a UserData object, which the server fills
        /// by ref. A WebException during the call gets its own network message. Any other exception
        /// is caught by the outer handler.
        /// </summary>
        private ReturnCodes AuthUserOld(IASIProgressCallback2 progress, string AuthenticationKey, AuthApplications Appl)
        {
            ReturnCodes rc;
            try
            {
                SecureServices ss;
                int? hostVersion;

                if (GetSecureServices(out ss, out hostVersion, out rc, progress, true))
                {
                    ss.Timeout = 20000;

                    sParadigmPlus.UserData u = new sParadigmPlus.UserData();
                    u.Password = oUser.Password;
                    u.UserName = oUser.UserName;
                    u.MachineID = oUser.MachineID;

                    try
                    {
                        rc = ss.AuthenticateUserApp(ref u, AuthenticationKey, Appl);
                    }
                    catch (WebException ex)
                    {
                        Progress.SetText(progress, RemoteDataAccessResources.Strings.NetworkProblemsDuringAuthenticate);
                        Progress.SetText(progress, ex.Message);
                        rc = ReturnCodes.BadUserNameOrPassword;
                    }

                    if (rc == ReturnCodes.Success)
                    {
                        oUser.LastUpdate = u.LastUpdate;
                        oUser.UserID = u.UserID;
                        // An existing cookie is reused and only its SessionID is overwritten, so
                        // any keys it already holds are kept.
                        if (oUser.SessionCookie == null)
                        {
                            oUser.SessionCookie = new SessionCookie();
                        }
                        oUser.SessionCookie.SessionID = u.SessionID;
                        oUser.Manufacturer = u.Manufacturer;
                        oUser.PasswordExpirationDate = u.PasswordExpirationDate;
                        oUser.TwoStepMarkupAmt = u.TwoStepMarkupAmt;
                        oUser.TwoStepMarkupPct = u.TwoStepMarkupPct;
                        oUser.Custom6 = u.Custom6;
                        rc = AuthUserVerification(oUser);
                    }
                }
                else
                {
                    rc = ReturnCodes.BadUserNameOrPassword;
                }
            }
            catch (Exception ex)
            {
                Progress.SetText(progress, RemoteDataAccessResources.Strings.FailedToConnect);
                Progress.SetText(progress, ex.Message);
                rc = ReturnCodes.BadUserNameOrPassword;
            }

            return rc;
        }

        private ReturnCodes AuthUserVerification(ZALDETIA.User.clsUser authUser)
        {
            // TimeSpan.Days truncates toward zero. With a 14-day warning setting, an expiry 20
            // days away gives Success, 10 days gives SuccessButPasswordAboutToExpire, and today or
            // earlier gives PasswordExpired.
            TimeSpan diff = authUser.PasswordExpirationDate - DateTime.Today;
            if (diff.Days <= 0)
            {
                return ReturnCodes.PasswordExpired;
            }
            else if (diff.Days <= m_LoginConfig.DaysToWarnBeforePasswordExpiration)
            {
                return ReturnCodes.SuccessButPasswordAboutToExpire;
            }

            return ReturnCodes.Success;
        }

        /// <summary>
        /// Signs in again without a progress callback, using the configured web authentication key.
        /// The retry wrappers and the unlock step in the quote download rely on this.
        /// </summary>
        private ReturnCodes LoginUser()
        {
            return AuthenticateUser(null, appConfig.WebAuthenticationKey);
        }

        /// <summary>
        /// Defaults to no progress callback and to probing even when only one server is configured.
        /// </summary>
        private int FindBestServer(ServiceType ServiceType)
        {
            return FindBestServer(ServiceType, null);
        }

        private int FindBestServer(ServiceType ServiceType, IASIProgressCallback2 progress)
        {
            return FindBestServer(ServiceType, progress, false);
        }

        /// <summary>
        /// Returns 0 after moving the first server that answers to the front of arrServers, or -1
        /// if none answers or server access is disabled. The start time is recorded only on the
        /// first search, while it still equals DateTime.MinValue, and the end time is set only on
        /// that same search.
        /// </summary>
        private int FindBestServer(ServiceType ServiceType, IASIProgressCallback2 progress, bool SkipIfOnlyOneServer)
        {
            bool bFirstTimeLooking = false;
            int best_server = -1;

            Progress.SetText(progress, (m_bServerAccessDisabled) ? RemoteDataAccessResources.Strings.ServerAccessIsDisabledMsg : RemoteDataAccessResources.Strings.StartLookingForBestServerMsg);

            if (!m_bServerAccessDisabled)
            {
                if (RemoteServerConnectionTimedInfoStartTime == DateTime.MinValue)
                {
                    bFirstTimeLooking = true;
                    RemoteServerConnectionTimedInfoStartTime = DateTime.Now;
                }

                // With SkipIfOnlyOneServer set and a single configured server, that server is used
                // without being probed.
                if (SkipIfOnlyOneServer && arrServers.Count == 1)
                {
                    if (progress != null)
                    {
                        Progress.SetText(progress, String.Format(RemoteDataAccessResources.Strings.UsingServerMsg, arrServers[0].ToString()));
                    }
                    best_server = 0;
                }
                else
                {
                    string sPathToUse = string.Empty;
                    SoapHttpClientProtocol ss = null;
                    // Picks the proxy type and the path that is appended to each server's base
                    // address.
                    switch (ServiceType)
                    {
                        case ServiceType.QuoteService:
                            ss = new ZALDETIA.RemoteDataAccess.sQuote.QuoteService();
                            sPathToUse = sQuoteService;
                            break;
                        case ServiceType.SecureService:
                            ss = new ZALDETIA.RemoteDataAccess.sParadigmPlus.SecureServices();
                            sPathToUse = sSecureService;
                            break;
                        case ServiceType.AutoloaderService:
                            ss = new ZALDETIA.RemoteDataAccess.sAutoloader.AutoloaderServices();
                            sPathToUse = sAutoLoaderService;
                            break;
                    }

                    // Tries the servers in list order, with a 10 second timeout each. For example,
                    // if [A, B, C] is tried and B answers, the list becomes [B, A, C] and the
                    // method returns 0, so later searches try B first.
                    for (int l = 0; l < arrServers.Count; l++)
                    {
                        try
                        {
                            string ss_name = arrServers[l].ToString();
                            // Empty server entries are skipped without being probed.
                            if (!string.IsNullOrEmpty(ss_name))
                            {
                                if (progress != null)
                                {
                                    Progress.SetText(progress, String.Format(RemoteDataAccessResources.Strings.TryingServerMsg, ss_name));
                                }
                                ss.Url = ss_name + sPathToUse;
                                ss.Timeout = 10000;
                                bool bIsAlive = false;
                                switch (ServiceType)
                                {
                                    case ServiceType.QuoteService:
                                        bIsAlive = ((sQuote.QuoteService)ss).IsAlive();
                                        break;
                                    case ServiceType.SecureService:
                                        bIsAlive = ((sParadigmPlus.SecureServices)ss).IsAlive();
                                        break;
                                    case ServiceType.AutoloaderService:
                                        bIsAlive = ((sAutoloader.AutoloaderServices)ss).IsAlive();
                                        break;
                                }
                                if (bIsAlive)
                                {
                                    if (l != 0)
                                    {
                                        arrServers.RemoveAt(l);
                                        arrServers.Insert(0, ss_name);
                                    }
                                    best_server = 0;
                                    break;
                                }
                            }
                        }
                        catch (System.Net.WebException ex)
                        {
                            // A WebException reports the error and pauses for 2 seconds before the
                            // next server. Other exception types are not caught here.
                            Progress.SetText(progress, RemoteDataAccessResources.Strings.ExceptionWhileFindServerMsg + ex.Message);
                            System.Threading.Thread.Sleep(2000);
                        }
                    }
                }

                if (bFirstTimeLooking)
                {
                    RemoteServerConnectionTimedInfoEndTime = DateTime.Now;
                }
            }

            return best_server;
        }

     
        /// <summary>
        /// When the call reports BadUserNameOrPassword, this signs in again and retries once, but
        /// only if the new sign-in returns plain Success.
        /// </summary>
        public ReturnCodes GetAllMessages(Guid machineID, Guid userID, ref string messages)
        {
            lock (this)
            {
                ReturnCodes rc = GetAllMessagesP(machineID, userID, ref messages);

                if (rc == ReturnCodes.BadUserNameOrPassword)
                {
                    rc = LoginUser();

                    if (rc == ReturnCodes.Success)
                    {
                        rc = GetAllMessagesP(machineID, userID, ref messages);
                    }
                }

                return rc;
            }
        }
        private ReturnCodes GetAllMessagesP(Guid machineID, Guid userID, ref string messages)
        {
            lock (this)
            {
                ReturnCodes rc;
                QuoteService qs;
                int? serverVersion;

                if (GetQuoteService(out qs, out serverVersion, out rc))
                {
                    // Gives the proxy a 500 second timeout for what can be a large message
                    // download.
                    qs.Timeout = 500000;
                    Guid[] locks = null;
                    MemoryStream msZippedData = new MemoryStream();

                    // The server prepares the user's messages and returns the chunk ids. Each
                    // chunk is decoded from Base64 and appended, and the joined bytes are
                    // decompressed into the messages string.
                    rc = qs.InitializeAllMessagesForUser(ref locks, userID, machineID);
                    if (rc == ReturnCodes.Success && locks != null && locks.Length > 0)
                    {
                        string zippedData = "";
                        for (int i = 0; i < locks.Length; i++)
                        {
                            rc = qs.GetAllCompressedMessagesForUser(locks[i], userID, machineID, ref zippedData);

                            if (rc != ReturnCodes.Success)
                            {
                                break;
                            }

                            byte[] databyte;
                            databyte = System.Convert.FromBase64String(zippedData);
                            msZippedData.Write(databyte, 0, databyte.Length);
                        }

                        // messages changes only when every chunk arrived. A failure leaves the
                        // caller's string as it was.
                        if (rc == ReturnCodes.Success)
                        {
                            byte[] zippedByteData = msZippedData.ToArray();

                            messages = DecompressData(zippedByteData);
                        }
                    }
                }

                return rc;
            }
        }

        /// <summary>
        /// Copies the service's NameGUID items into the library's NameGUID type. alList is replaced
        /// whenever the service returns a non-null array, whatever rc says.
        /// </summary>
        private ReturnCodes GetAllMessages(Guid gMachineID, Guid gUserID, ref NameGUIDList alList)
        {
            sQuote.NameGUID[] names = null;
            ZALDETIA.CommonLibrary.NameValue.NameGUID ng;
            ReturnCodes rc;
            QuoteService qs;
            int? serverVersion;

            if (GetQuoteService(out qs, out serverVersion, out rc))
            {
                rc = qs.GetAllMessages(gMachineID, gUserID, out names);
                if (names != null)
                {
                    alList = new NameGUIDList();
                    foreach (sQuote.NameGUID item in names)
                    {
                        ng = new ZALDETIA.CommonLibrary.NameValue.NameGUID();
                        ng.ID = item.ID;
                        ng.Name = item.Name;
                        alList.Add(ng);
                    }
                }
            }

            return rc;
        }
        private ReturnCodes GetMessage(Guid gMessageID, ref string Message)
        {
            ReturnCodes rc;
            QuoteService qs;
            int? serverVersion;

            if (GetQuoteService(out qs, out serverVersion, out rc))
            {
                // Passes the message id through, and the service fills Message by ref.
                rc = qs.GetMessage(gMessageID, ref Message);
            }

            return rc;
        }
        public ReturnCodes GetAllRelatedQuoteIDS(ref System.Collections.ArrayList alQuotes, Guid QuoteID)
        {
            lock (this)
            {
                // Same pattern as GetAllMessages: one new sign-in and one retry after
                // BadUserNameOrPassword.
                ReturnCodes rc = GetAllRelatedQuoteIDSP(ref alQuotes, QuoteID);

                if (rc == ReturnCodes.BadUserNameOrPassword)
                {
                    rc = LoginUser();

                    if (rc == ReturnCodes.Success)
                    {
                        rc = GetAllRelatedQuoteIDSP(ref alQuotes, QuoteID);
                    }
                }

                return rc;
            }
        }
        private ReturnCodes GetAllRelatedQuoteIDSP(ref System.Collections.ArrayList alQuotes, Guid quoteID)
        {
            ReturnCodes rc;
            QuoteService qs;
            int? serverVersion;

            if (GetQuoteService(out qs, out serverVersion, out rc))
            {
                Guid[] QIDs = new Guid[0];
                // The returned ids are appended to the caller's list without clearing it, so the
                // list must be non-null and any existing entries remain.
                rc = qs.GetAllRelatedQuoteIDs(out QIDs, quoteID);

                if (rc == ReturnCodes.Success && QIDs.Length > 0)
                {
                    for (int i = 0; i < QIDs.Length; i++)
                    {
                        alQuotes.Add(QIDs[i]);
                    }
                }
            }

            return rc;
        }
        /// <summary>
        /// Saves the quote to the server as compressed header and line chunks, but only while it is
        /// unlocked or locked for the Customer or Cognitive reason. A quote locked for another
        /// reason returns QuoteLocked with an explanatory message in order. If IsQuoteLocked itself
        /// fails, nothing is sent and rc keeps the value from GetQuoteService.
        /// </summary>
        private ReturnCodes Order(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, ref string order, LineItemMasterHashCodeList alHashCodes,
            Guid UserID, bool UpdateQuoteStatus)
        {
            ReturnCodes rc;
            QuoteService qs;
            int? serverVersion;

            if (GetQuoteService(out qs, out serverVersion, out rc))
            {
                // Gives the order calls a 200 second timeout on this proxy.
                qs.Timeout = 200000;
                String errorMessage = "";
                // we need to force the formatting of items to invariant,
                // because most quoting computers use the comma as a decimal,
                // which is generally how we would prefer to handle floating point numbers,
                // but since ASMX's floatingpoint number zero deserialization is broken,
                // we need to do this to get this bug fix ao far as quoting is concerned
                System.IFormatProvider formatP = System.Globalization.CultureInfo.InvariantCulture;

                int qLockReason = 0;
                if (IsQuoteLocked(oQuote.QuotationID, ref qLockReason) == ReturnCodes.Success)
                {
                    LockReason qlr = (LockReason)qLockReason;
                    if (qlr == LockReason.NotLocked || qlr == LockReason.Customer || qlr == LockReason.Cognitive)
                    {
                        // This client-made id is passed to both SaveCompressedLinesToServer and
                        // CompressedQuoteOrder3, which ties the two calls together.
                        Guid newlock = Guid.NewGuid();

                        // The original price is set once, while it is still -1 and a total is
                        // present. For example, a total of 1500 with an original of -1 sets the
                        // original to 1500.
                        if (oQuote.TotalCustomerPrice > -1 && oQuote.OriginalTotalCustomerPrice == -1)
                        {
                            oQuote.OriginalTotalCustomerPrice = oQuote.TotalCustomerPrice;
                        }

                        // if we have hashcodes, then we need to verify
                        // that the client copy that was deserialized and also
                        // the server's copy that is going to be modified have changed,
                        // must reset the hashcodes in the LIM's before this occurs.
                        HashCodeChecks(alHashCodes, oQuote);
                        
                        // The server version is checked before the quote is serialized and zipped,
                        // because that is when the quote's encoding is set.
                        DowngradeQuoteToUseDefaultEncodingIfAppropriate(serverVersion, oQuote);
                        
                        long[] newlocks = null;
                        // The header chunks are uploaded first, and their ids fill newlocks for
                        // the final order call. If this upload fails, nothing else is sent and rc
                        // keeps its earlier value.
                        if (ZipQuoteChunkNSaveToServer(ref newlocks, oQuote, qs, serverVersion))
                        {
                            LineItemMasterChunkIDList liChunkids = new LineItemMasterChunkIDList();
                            // Zips and uploads the lines, collecting their chunk ids in liChunkids
                            // and using the hash codes to decide what is sent.
                            ZipLineItemsChunkNSaveToServer(liChunkids, oQuote, alHashCodes, qs, serverVersion);

                            if (ChunkDisableCancel != null)
                            {
                                // Once the uploads are done, cancelling is disabled for the
                                // server-side save that follows.
                                ChunkDisableCancel(true);
                            }

                            if (liChunkids.Count > 0)
                            {
                                if (SetText != null)
                                {
                                    SetText(RemoteDataAccessResources.Strings.SavingLineItems);
                                }
                                rc = qs.SaveCompressedLinesToServer(ZipDataPerServiceVersion(liChunkids.GetSerialization(), ServiceType.QuoteService, serverVersion), UserID, oUser.MachineID, oQuote.QuotationID, ref order, newlock);

                                // The reply is decompressed on success, and also on failure when
                                // the server returned text, so an error message stays readable.
                                if (rc == ReturnCodes.Success || (order != null && order.Length > 0))
                                {
                                    order = DecompressData(order);
                                }
                            }
                            else
                            {
                                // With no line chunks there are no lines to save, so Success lets
                                // the order call go ahead.
                                rc = ReturnCodes.Success;
                            }

                            if (rc == ReturnCodes.Success)
                            {
                                if (SetText != null)
                                {
                                    SetText(String.Format(RemoteDataAccessResources.Strings.SavingQuote, appConfig.SystemNameRetailQuoteSingularCaps));
                                }
                                // Completes the order with the header chunk ids. LastServerUpdate
                                // is formatted as year-month-day and 24-hour time under the
                                // invariant culture, so the separators do not depend on the local
                                // settings.
                                rc = qs.CompressedQuoteOrder3(newlocks, UserID, oUser.MachineID, oQuote.QuotationID,
                                    oQuote.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", formatP), errorMessage, ref order, newlock, oQuote.QuoteNumber, UpdateQuoteStatus);
                                
                                if (rc == ReturnCodes.Success || (order != null && order.Length > 0))
                                {
                                    order = DecompressData(order);
                                }
                            }

                            // The serialized unit configuration and drawing state is reset after
                            // the upload, whether or not the order call succeeded.
                            oQuote.ResetUnitConfigurationSerialize();
                            oQuote.ResetUnitDrawingSerialize();
                        }
                    }
                    else
                    {
                        rc = ReturnCodes.QuoteLocked;
                        // The message is built from the quote id, the lock reason and the quote's
                        // status.
                        order = CreateQuoteLockedErrorMessage(oQuote.QuotationID, qlr, oQuote.Status);
                    }
                }
            }
            else
            {
                rc = ReturnCodes.BadUserNameOrPassword;
            }

            return rc;
        }
        #endregion
    }
}
