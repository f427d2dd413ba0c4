/*
 * Forwards favorites, quote notes, client search, appointment, held-item, installation-charge,
 * reason-code and Centerpoint/touch-time requests to two remote web service proxies: one obtained
 * through GetSecureServices, the other through GetQuoteService. Many public methods are thin
 * wrappers around a private ...P worker. The worker makes one remote call and returns a
 * ReturnCodes value. When that value is InvalidSessionID, the wrapper calls LoginUser and, if
 * login succeeds, runs the worker once more. Workers serialize their inputs, often passing them
 * through CompressData with the service type and reported version, and most readers run
 * DecompressData on a Success reply before loading it into the caller's DataTable or object.
 */
using System;
using System.Collections;using System.Collections.Generic;
using System.Diagnostics;using System.Data;using System.Runtime.InteropServices;
using System.Security.Permissions;using ZALDETIA.CommonLibrary;using ZALDETIA.IDataAccess; using System.IO;
using ZALDETIA.CommonLibrary.StockUnits;using System.Threading;
using ResourceSchedulingClassLibrary;using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccess
{    
    /// <summary>
    /// RemoteDataAccess is a class that implements the IRemoteDataAccess interface
    /// It works as a data access layer that retrieves data from database on a remote
    /// server.
    /// </summary>
    public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {

        #region IRemoteDataAccess Member

        /// <summary>
        /// Fills the caller's oData with installation charges for QuoteID and returns the service's
        /// code. The reply is a compressed string that is decompressed, written into a MemoryStream
        /// and parsed with DataTable.ReadXml. Rows are added only when the call succeeds and the
        /// string is non-empty, so an empty reply leaves oData untouched while still returning
        /// Success.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetLineItemInstallationChargesForQuoteP(Guid QuoteID, ZALDETIA.CommonLibrary.UserContexts userContext, ref DataTable oData)
        {
            // Both branches below deliver the compressed charge data through this string. It stays
            // empty when the call fails or the service sends nothing.
            String sInstallChargesCompressData = string.Empty;
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;

            // Work happens only when GetSecureServices returns true; otherwise rc, as that call
            // set it, is returned unchanged.
            if (GetSecureServices(out webService, out WSVersion, out rc))
            {
                // WSVersion is a nullable int, and a lifted comparison with null is false, so a
                // null version takes the versioned branch. Example: version 1 uses the older call
                // that fills the string by ref, while version 2 or higher uses the
                // parameter-object call.
                if (WSVersion < 2)
                    rc = webService.GetLineItemInstallationChargesForQuote(ref sInstallChargesCompressData, QuoteID);
                else
                {
                    // The versioned call carries the user context as well as the quote ID. The
                    // older call has no slot for it, so userContext is ignored below version 2.
                    GetInstallChargesForQuoteInputParams prms = new GetInstallChargesForQuoteInputParams();
                    prms.QuoteID = QuoteID;
                    prms.UserContext = userContext;

                    string OutputParams;
                    // The input parameter object's serialization is sent without CompressData. The
                    // compressed charges come back inside the serialized output parameters and are
                    // extracted on Success.
                    rc = webService.GetLineItemInstallationChargesForQuoteVersioned(prms.GetSerialization(), out OutputParams);
                    if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    {
                        GetInstallChargesForQuoteOutputParams outParams = new GetInstallChargesForQuoteOutputParams();
                        outParams.LoadSerialization(OutputParams);
                        sInstallChargesCompressData = outParams.InstallChargesCompressed;
                    }
                }

                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    if (!string.IsNullOrEmpty(sInstallChargesCompressData))
                    {
                        // The same variable now holds the decompressed XML text, which the steps
                        // below parse.
                        sInstallChargesCompressData = DecompressData(sInstallChargesCompressData);
                        // ReadXml here reads from a stream, so the text is first written into
                        // memory through a StreamWriter.
                        using (MemoryStream ms = new MemoryStream())
                        {
                            using (StreamWriter sw = new StreamWriter(ms))
                            {
                                sw.Write(sInstallChargesCompressData);
                                // Flush pushes the writer's buffered text into ms; without it the
                                // stream could still be empty when ReadXml runs.
                                sw.Flush();
                                // An exception thrown while rewinding or parsing is caught and
                                // dropped, so the method still returns the service's Success code.
                                try
                                {
                                    // Writing leaves the position at the end of the stream.
                                    // Rewinding to 0 lets ReadXml see the data from the first byte
                                    // rather than nothing.
                                    ms.Position = 0;
                                    oData.ReadXml(ms);
                                }
                                catch
                                {
                                }
                            }
                        }
                    }
                }
            }
            return rc;
        }

        #endregion

        #region IExternalDataAccess Member
        /// <summary>
        /// Always throws NotImplementedException, so callers on the external-user path cannot
        /// record a confirmation through this member.
        /// </summary>
        public void UpdateConfirmedByForQuotes(string quoteIDs, Guid userID)
        {
            throw new NotImplementedException("Confirmation is not implemented for external users.");
        }
        /// <summary>
        /// Always throws, as UpdateConfirmedByForQuotes does.
        /// </summary>
        public void UpdateConfirmedByForAppointments(string appointmentIDs, Guid userID)
        {
            throw new NotImplementedException("Confirmation is not implemented for external users.");
        }
        /// <summary>
        /// Leaves historicalInfo as it is: no history for external users.
        /// </summary>
        public void GetScheduledQuoteTaskHistory(int quoteTaskID, ref DataTable historicalInfo)
        {
        }
        /// <summary>
        /// Returns null rather than an empty list, so callers must check for null before iterating.
        /// </summary>
        public InstallerList GetAllInstallers()
        {
            return null;
        }
        /// <summary>
        /// Returns null for every quote ID; no charges table is built.
        /// </summary>
        public DataTable GetLineItemAdditionalCharges(Guid gQuoteID)
        {
            return null;
        }
        /// <summary>
        /// Always throws; the charges table passed in is not sent anywhere.
        /// </summary>
        public void SaveLineItemAdditionalCharges(DataTable dtCharges)
        {
            throw new NotImplementedException("SaveLineItemAdditionalCharges is not implemented for external users.");
        }
        /// <summary>
        /// Always throws; the modification object is not sent anywhere.
        /// </summary>
        public void SaveLineItemInstallLineModification(LineItemInstallLineModification oLineItemInstallLineModification)
        {
            throw new NotImplementedException("SaveLineItemInstallLineModification is not implemented for external users.");
        }
        /// <summary>
        /// Returns null rather than an empty list for every quote ID.
        /// </summary>
        public List<AppointmentObject> GetAppointmentsForQuote(Guid gQuoteID)
        {
            return null;
        }
        /// <summary>
        /// FillReasonCodes fills allReasonCodes, and each code whose AllowOnService is true is
        /// copied over in the order it appears. Example: codes A (true), B (false), C (true) yield
        /// A, C. An empty source list yields an empty, non-null list.
        /// </summary>
        public ReasonCodeList GetServiceReasonCodes()
        {
            ReasonCodeList allReasonCodes = new ReasonCodeList();
            ReasonCodeList serviceReasonCodes = new ReasonCodeList();
            this.FillReasonCodes(ref allReasonCodes);
            foreach (ReasonCode reasonCode in allReasonCodes)
            {
                if (reasonCode.AllowOnService)
                    serviceReasonCodes.Add(reasonCode);
            }
            return serviceReasonCodes;
        }
        /// <summary>
        /// Returns the table even when both attempts fail. It is then the empty table the worker
        /// created, so an empty result can mean either no held items or a failed call.
        /// </summary>
        public DataTable GetSchedulableHeldItemsForQuote(Guid gQuoteID)
        {
            DataTable oData;
            // InvalidSessionID is taken to mean the session has expired. The && short-circuits,
            // so LoginUser runs only on that code, and the call is retried once only if login
            // succeeds. The retry's return code is dropped, so the caller sees only the table.
            if (this.GetSchedulableHeldItemsForQuoteP(gQuoteID, out oData) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                this.GetSchedulableHeldItemsForQuoteP(gQuoteID, out oData);
            return oData;
        }
        /// <summary>
        /// A fresh DataTable is assigned to oData before anything else, so the out parameter is set
        /// on every path and a retry starts from an empty table.
        /// </summary>
        private WeltaRia.WebCommon.ReturnCodes GetSchedulableHeldItemsForQuoteP(Guid gQuoteID, out DataTable oData)
        {
            oData = new DataTable();
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
            {
                string sData;
                rc = webService.GetSchedulableHeldItemsForQuote(gQuoteID, out sData);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    // ReadXml parses the decompressed XML from a StringReader. The name is set
                    // afterwards, so a successful read always leaves the table named
                    // "LineItemHeldItems".
                    oData.ReadXml(new StringReader(this.DecompressData(sData)));
                    oData.TableName = "LineItemHeldItems";
                }
            }
            return rc;
        }
        /// <summary>
        /// The return code of either attempt is discarded, so the caller gets no indication of
        /// whether the update succeeded. A retry sends the same table a second time.
        /// </summary>
        public void UpdateSchedulableHeldItemsForQuote(DataTable oData)
        {
            if (this.UpdateSchedulableHeldItemsForQuoteP(oData) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                this.UpdateSchedulableHeldItemsForQuoteP(oData);
        }
        private WeltaRia.WebCommon.ReturnCodes UpdateSchedulableHeldItemsForQuoteP(DataTable oData)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
            {
                StringWriter stringWriter = new StringWriter();
                // WriteSchema embeds the column definitions with the rows, so the receiving side
                // can rebuild the table structure from the XML alone. The text is then compressed
                // with the secure-service type and reported version.
                oData.WriteXml(stringWriter, XmlWriteMode.WriteSchema);
                rc = webService.UpdateSchedulableHeldItemsForQuote(this.CompressData(stringWriter.ToString(), ServiceType.SecureService, WSVersion));
            }
            return rc;
        }
        /// <summary>
        /// Completes an appointment through the secure service with the usual single retry,
        /// discarding the outcome code. Here UserContext is a plain int, unlike the UserContexts
        /// object used for installation charges.
        /// </summary>
        public void CompleteAppointment(AppointmentObject oAppointment, int UserContext)
        {
            if (this.CompleteAppointmentP(oAppointment, UserContext) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                this.CompleteAppointmentP(oAppointment, UserContext);
        }
        private WeltaRia.WebCommon.ReturnCodes CompleteAppointmentP(AppointmentObject oAppointment, int UserContext)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
                rc = webService.CompleteAppointment(this.CompressData(oAppointment.GetSerialization(), ServiceType.SecureService, WSVersion), UserContext);
            return rc;
        }
        #endregion

        #region IClientSearch Members

        /// <summary>
        /// Returns the first attempt's code if it is not InvalidSessionID. Otherwise it returns
        /// LoginUser's code if login fails, or the retry's code if login succeeds. Example:
        /// InvalidSessionID, then login Success, then Success yields Success. InvalidSessionID
        /// followed by a failed login yields the login's code, and no retry is made.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetClientSearchResults(ClientSearchOptions oCSO,
            ClientSearchInformationList clients)
        {
            WeltaRia.WebCommon.ReturnCodes rc
                = this.GetClientSearchResultsP(oCSO, clients);
            if (rc == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = this.GetClientSearchResultsP(oCSO, clients);
            }
            return rc;
        }
        /// <summary>
        /// Public, unlike most workers, so calling it directly bypasses the session-retry wrapper
        /// above.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetClientSearchResultsP(ClientSearchOptions oCSO,
            ClientSearchInformationList clients)
        {
            // The initial GeneralFailure is always replaced, because GetQuoteService assigns rc as
            // an out argument before anything reads it.
            WeltaRia.WebCommon.ReturnCodes rc
                = WeltaRia.WebCommon.ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            // Quote-service workers share this guard: they proceed only when GetQuoteService
            // returns true, and below version 8 they report MethodNotImplemented without making
            // the remote call. A null version compares false, so it reaches the call.
            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {

                    string input = CompressData(oCSO.GetSerialization(), ServiceType.QuoteService,
                        WSVersion);
                    // The service fills this byte array by ref. On Success it is loaded with
                    // LoadBinarySerialization, rather than the string LoadSerialization the
                    // favorites calls use, and no DecompressData step is applied.
                    byte[] output = null;

                    rc = webService.GetClientSearchResults(input, ref output);

                    if (rc == ReturnCodes.Success)
                        clients.LoadBinarySerialization(output);
                }
            }
            return rc;
        }

        /// <summary>
        /// Follows the same retry rule as GetClientSearchResults. FavoriteID is written back only
        /// on Success, so after an InvalidSessionID the retry saves the favorite exactly as a first
        /// call would.
        /// </summary>
        public ReturnCodes SaveFavorite(Favorite favorite)
        {
            ReturnCodes rc = this.SaveFavoriteP(favorite);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                    rc = this.SaveFavoriteP(favorite);
            }
            return rc;
        }
        private ReturnCodes SaveFavoriteP(Favorite favorite)
        {
            ReturnCodes rc = ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {
                    string sOutput = String.Empty;
                    string sInput = CompressData(favorite.GetSerialization(), ServiceType.QuoteService,
                        WSVersion);
                    // The reply is a compressed serialization of output parameters. Only on
                    // Success is it decompressed and the server's FavoriteID copied onto the
                    // caller's Favorite, so a successful save leaves that object carrying its
                    // assigned ID.
                    rc = webService.SaveFavorite(sInput, out sOutput);

                    if (rc == ReturnCodes.Success)
                    {
                        SaveFavoriteOutputParams outputParams = new SaveFavoriteOutputParams();
                        outputParams.LoadSerialization(DecompressData(sOutput));
                        favorite.FavoriteID = outputParams.FavoriteID;
                    }
                }
            }

            return rc;
        }
        /// <summary>
        /// The result goes into the caller-supplied Favorite rather than a return value. That
        /// object changes only when a call succeeds.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetUserFavorite(int favoriteID, Favorite outputFavorites, 
            bool loadUnitConfiguration)
        {
            WeltaRia.WebCommon.ReturnCodes rc = this.GetUserFavoriteP(favoriteID,
                outputFavorites, loadUnitConfiguration);
            if (rc == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = this.GetUserFavoriteP(favoriteID, outputFavorites, loadUnitConfiguration);
            }
            return rc;
        }
        private WeltaRia.WebCommon.ReturnCodes GetUserFavoriteP(int favoriteID, Favorite outputFavorites, 
            bool loadUnitConfiguration)
        {
            WeltaRia.WebCommon.ReturnCodes rc
                = WeltaRia.WebCommon.ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {
                    string sOutput = String.Empty;

                    GetUserFavoriteInputParams inputParams = new GetUserFavoriteInputParams();
                    inputParams.FavoriteID = favoriteID;
                    // LoadConfiguration carries the caller's loadUnitConfiguration flag to the
                    // server.
                    inputParams.LoadConfiguration = loadUnitConfiguration;               

                    string sInput = CompressData(inputParams.GetSerialization(),
                        ServiceType.QuoteService, WSVersion);
                    rc = webService.GetUserFavorite(sInput, out sOutput);

                    if (rc == ReturnCodes.Success)
                        outputFavorites.LoadSerialization(DecompressData(sOutput));
                }
            }

            return rc;
        }
        /// <summary>
        /// Loads the favorites for userID into the caller's Favorites collection, with the usual
        /// single retry; loadUnitConfiguration travels as LoadConfiguration.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetAllUserFavorites(Guid userID,
            Favorites outputFavorites, bool loadUnitConfiguration)
        {
            WeltaRia.WebCommon.ReturnCodes rc = this.GetAllUserFavoritesP(userID,
                outputFavorites, loadUnitConfiguration);
            if (rc == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = this.GetAllUserFavoritesP(userID, outputFavorites, loadUnitConfiguration);
            }
            return rc;
        }
        private WeltaRia.WebCommon.ReturnCodes GetAllUserFavoritesP(Guid userID,
            Favorites outputFavorites, bool loadUnitConfiguration)
        {
            WeltaRia.WebCommon.ReturnCodes rc
                = WeltaRia.WebCommon.ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {
                    string sOutput = String.Empty;

                    GetAllUserFavoriteInputParams inputParams = new GetAllUserFavoriteInputParams();
                    inputParams.UserID = userID;
                    inputParams.LoadConfiguration = loadUnitConfiguration;

                    string sInput = CompressData(inputParams.GetSerialization(),
                        ServiceType.QuoteService, WSVersion);
                    rc = webService.GetAllUserFavorites(sInput, out sOutput);

                    if (rc == ReturnCodes.Success)
                        outputFavorites.LoadSerialization(DecompressData(sOutput));
                }
            }

            return rc;
        }

        /// <summary>
        /// count is assigned only when the service replies with Success, so on any failure it keeps
        /// the value the caller passed in.
        /// </summary>
        public ReturnCodes GetUserFavoriteCount(Guid userID, ref int count)
        {
            ReturnCodes rc = this.GetUserFavoriteCountP(userID, ref count);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                    rc = this.GetUserFavoriteCountP(userID, ref count);
            }
            return rc;
        }
        private ReturnCodes GetUserFavoriteCountP(Guid userID, ref int count)
        {
            ReturnCodes rc = ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {
                    string sOutput = String.Empty;

                    GetUserFavoriteCountInputParams inputParams = new GetUserFavoriteCountInputParams();
                    inputParams.UserID = userID;

                    string sInput = CompressData(inputParams.GetSerialization(),
                        ServiceType.QuoteService, WSVersion);
                    rc = webService.GetUserFavoriteCount(sInput, out sOutput);

                    if (rc == ReturnCodes.Success)
                    {
                        GetUserFavoriteCountOutputParams ouputParams = new GetUserFavoriteCountOutputParams();
                        ouputParams.LoadSerialization(DecompressData(sOutput));
                        // The count comes from FavoriteCount in the decompressed output
                        // parameters.
                        count = ouputParams.FavoriteCount;
                    }
                }
            }

            return rc;
        }

        /// <summary>
        /// Sends the favorite ID and user ID together in one compressed parameter object. The
        /// service returns only a code, so no reply is parsed.
        /// </summary>
        private ReturnCodes DeleteFavoriteP(int favoriteID, Guid userID)
        {
            ReturnCodes rc = ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {
                    DeleteFavoriteInputParams inputParams = new DeleteFavoriteInputParams();
                    inputParams.FavoriteID = favoriteID;
                    inputParams.UserID = userID;

                    string sInput = CompressData(inputParams.GetSerialization(),
                        ServiceType.QuoteService, WSVersion);
                    rc = webService.DeleteFavorite(sInput);
                }
            }

            return rc;
        }
        /// <summary>
        /// Deletes with the usual single retry after a fresh login, returning the last code
        /// obtained.
        /// </summary>
        public ReturnCodes DeleteFavorite(int favoriteID, Guid userID)
        {
            ReturnCodes rc = this.DeleteFavoriteP(favoriteID, userID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                    rc = this.DeleteFavoriteP(favoriteID, userID);
            }
            return rc;
        }
        /// <summary>
        /// As with the count call, isFavoriteNameUnique is written only after a Success reply, so
        /// callers should check the return code before trusting the flag.
        /// </summary>
        public ReturnCodes IsFavoriteNameUnique(Guid userID, string favoriteName, 
            ref bool isFavoriteNameUnique)
        {
            ReturnCodes rc = this.IsFavoriteNameUniqueP(userID, favoriteName, ref isFavoriteNameUnique);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                    rc = this.IsFavoriteNameUniqueP(userID, favoriteName, ref isFavoriteNameUnique);
            }
            return rc;
        }
        private ReturnCodes IsFavoriteNameUniqueP(Guid userID, string favoriteName,
            ref bool isFavoriteNameUnique)
        {
            ReturnCodes rc = ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {

                    IsFavoriteNameUniqueInputParams inputParams = new IsFavoriteNameUniqueInputParams();
                    inputParams.FavoriteName = favoriteName;
                    inputParams.UserID = userID;

                    string sInput = CompressData(inputParams.GetSerialization(),
                        ServiceType.QuoteService, WSVersion);
                    string sOutput = string.Empty;
                    rc = webService.IsFavoriteNameUnique(sInput, out sOutput);

                    if (rc == ReturnCodes.Success)
                    {
                        IsFavoriteNameUniqueOutputParams ouputParams = new IsFavoriteNameUniqueOutputParams();
                        ouputParams.LoadSerialization(DecompressData(sOutput));
                        isFavoriteNameUnique = ouputParams.IsFavoriteNameUnique;
                    }
                }
            }

            return rc;
        }

        /// <summary>
        /// Sends the caller's InputFavorites together with userID and loads the server's reply into
        /// outputFavorites, using the usual single retry.
        /// </summary>
        public ReturnCodes GetUserSyncFavorites(Favorites InputFavorites, Guid userID, 
            Favorites outputFavorites)
        {
            ReturnCodes rc = this.GetUserSyncFavoritesP(InputFavorites, userID, outputFavorites);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == ReturnCodes.Success)
                    rc = this.GetUserSyncFavoritesP(InputFavorites, userID, outputFavorites);
            }
            return rc;
        }
        private ReturnCodes GetUserSyncFavoritesP(Favorites InputFavorites, Guid userID,
            Favorites outputFavorites)
        {
            ReturnCodes rc = ReturnCodes.GeneralFailure;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;

            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                if (WSVersion < 8)
                    rc = ReturnCodes.MethodNotImplemented;
                else
                {

                    GetUserSyncFavoritesInputParams inputParams = new GetUserSyncFavoritesInputParams();
                    inputParams.UserID = userID;
                    // The whole Favorites collection is embedded in the parameter object and
                    // serialized and compressed with it.
                    inputParams.Favorites = InputFavorites;

                    string sInput = CompressData(inputParams.GetSerialization(),
                        ServiceType.QuoteService, WSVersion);
                    string sOutput = string.Empty;
                    rc = webService.GetUserSyncFavorites(sInput, out sOutput);

                    if (rc == ReturnCodes.Success)
                    {
                        outputFavorites.LoadSerialization(DecompressData(sOutput));
                    }
                }
            }

            return rc;
        }
        #endregion

        /// <summary>
        /// Same shape as CompleteAppointment but calls CancelAppointment. Any return code,
        /// including a failed login, is discarded.
        /// </summary>
        public void CancelAppointment(AppointmentObject oAppointment, int UserContext)
        {
            if (this.CancelAppointmentP(oAppointment, UserContext) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                this.CancelAppointmentP(oAppointment, UserContext);
        }

        private WeltaRia.WebCommon.ReturnCodes CancelAppointmentP(AppointmentObject oAppointment, int UserContext)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
                rc = webService.CancelAppointment(this.CompressData(oAppointment.GetSerialization(), ServiceType.SecureService, WSVersion), UserContext);
            return rc;
        }

        #region IQuoteNotes Members

        /// <summary>
        /// Saves notes with one retry, discarding every code, so callers cannot tell whether the
        /// save succeeded.
        /// </summary>
        public void SaveQuoteNotes(Guid quoteID, string quoteNotes)
        {
            if (this.SaveQuoteNotesP(quoteID, quoteNotes) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                this.SaveQuoteNotesP(quoteID, quoteNotes);
        }

        private WeltaRia.WebCommon.ReturnCodes SaveQuoteNotesP(Guid quoteID, string quoteNotes)
        {
            WeltaRia.WebCommon.ReturnCodes rc = ReturnCodes.GeneralFailure;

            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService = null;
            int? WSVersion;
            if (this.GetQuoteService(out webService, out WSVersion, out rc))
                rc = webService.SaveQuoteNotes(quoteID, quoteNotes);

            return rc;
        }

        #endregion

        /// <summary>
        /// The table is created once, named "QuoteInfo", and passed by ref to both attempts.
        /// ReadXml runs only on Success, so after an InvalidSessionID the retry fills an untouched
        /// table. Callers always get a non-null table, which is empty if both attempts fail.
        /// </summary>
        public DataTable GetResourceSchedulingSearchResultInfoForQuote(Guid quoteID)
        {
            DataTable info = new DataTable("QuoteInfo");
            if (this.GetResourceSchedulingSearchResultInfoForQuoteP(quoteID, ref info) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID
                && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                this.GetResourceSchedulingSearchResultInfoForQuoteP(quoteID, ref info);
            return info;
        }

        private WeltaRia.WebCommon.ReturnCodes GetResourceSchedulingSearchResultInfoForQuoteP(Guid quoteID, ref DataTable info)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            ZALDETIA.RemoteDataAccess.sQuote.QuoteService webService;
            int? WSVersion;
            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                string xmlStr = string.Empty;
                // The service fills xmlStr by ref with compressed XML, which is decompressed and
                // parsed into info only on Success.
                rc = webService.GetResourceSchedulingSearchResultInfoForQuote(ref xmlStr, quoteID);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    info.ReadXml(new StringReader(this.DecompressData(xmlStr)));
            }
            return rc;
        }


        #region IQuoteNotes Members

        /// <summary>
        /// Returns an empty dictionary on any failure, and InvalidSessionID is treated like any
        /// other failure. On Success the dictionary from the output parameters replaces it. Inputs
        /// go as a plain serialization, and the reply is loaded without DecompressData, unlike the
        /// favorites calls.
        /// </summary>
        public Dictionary<Guid, string> GetQuoteNotesForQuotes(List<Guid> quoteIDs)
        {
            Dictionary<Guid, string> notes = new Dictionary<Guid, string>();

            ZALDETIA.RemoteDataAccess.sQuote.QuoteService
            webService = null;
            WeltaRia.WebCommon.ReturnCodes rc
                = WeltaRia.WebCommon.ReturnCodes.GeneralFailure;

            int? WSVersion;
            if (this.GetQuoteService(out webService, out WSVersion, out rc))
            {
                QuoteNotesForQuotesInputParams prms
                    = new QuoteNotesForQuotesInputParams();
                prms.QuoteIDs = quoteIDs;

                string sOutputParams = "";

                rc = webService.GetQuoteNotesForQuotes(prms.GetSerialization(), out sOutputParams);
                if (rc == ReturnCodes.Success)
                {
                    QuoteNotesForQuotesOutputParams outParms
                        = new QuoteNotesForQuotesOutputParams();
                    outParms.LoadSerialization(sOutputParams);

                    notes = outParms.QuoteNotesForQuoteID;
                }
            }

            return notes;
        }
        /// <summary>
        /// Locks this instance, so threads calling this method on the same object run it one at a
        /// time, including the login and retry. Returns false whenever no value was obtained.
        /// </summary>
        public bool GetClientGroupsIntegration(Guid ClientID)
        {
            lock (this)
            {
                bool ClientGroupIntegration = false;
                if (this.GetClientGroupsIntegrationP(ClientID, ref ClientGroupIntegration) == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID && this.LoginUser() == WeltaRia.WebCommon.ReturnCodes.Success)
                    this.GetClientGroupsIntegrationP(ClientID, ref ClientGroupIntegration);
                return ClientGroupIntegration;
            }
        }
        private WeltaRia.WebCommon.ReturnCodes GetClientGroupsIntegrationP(Guid ClientID, ref bool clientGroupIntegration)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sQuote.QuoteService webService;
            int? WSVersion;
            // rc is the code from GetQuoteService. The remote call returns the bool directly with
            // no code, so the wrapper's retry fires only when obtaining the service reports
            // InvalidSessionID.
            if (this.GetQuoteService(out webService, out WSVersion, out rc))
                clientGroupIntegration = webService.GetClientGroupsIntegration(ClientID);
            return rc;
        }

        #endregion

        #region Centerpoint
        /// <summary>
        /// On Success the caller's reference is replaced by a new CenterpointViewDBList. On failure
        /// the reference passed in is left as it was, which may be null.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetAllCenterpointViews(ref CenterpointViewDBList centerpointViews)
        {
            WeltaRia.WebCommon.ReturnCodes rc = GetAllCenterpointViewsP(ref centerpointViews);
            if (rc == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = this.GetAllCenterpointViewsP(ref centerpointViews);
            }
            return rc;
        }
        private WeltaRia.WebCommon.ReturnCodes GetAllCenterpointViewsP(ref CenterpointViewDBList centerpointViews)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
            {
                String serializationStr = String.Empty;

                rc = webService.GetAllCenterpointViews(out serializationStr);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    // A new list is built before loading, so entries from an earlier list the
                    // caller held are not mixed in.
                    centerpointViews = new CenterpointViewDBList();
                    centerpointViews.LoadSerialization(this.DecompressData(serializationStr));
                }
            }
            return rc;
        }

        /// <summary>
        /// Fetches one touch time by ID. The caller's reference is replaced with a new object only
        /// on Success.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetTouchTime(int ID, ref TouchTime touchTime)
        {
            WeltaRia.WebCommon.ReturnCodes rc = GetTouchTimeP(ID, ref touchTime);
            if (rc == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = this.GetTouchTimeP(ID, ref touchTime);
            }
            return rc;
        }
        private WeltaRia.WebCommon.ReturnCodes GetTouchTimeP(int ID, ref TouchTime touchTime)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
            {
                string serializationStr = String.Empty;

                // serializationStr is filled by ref and decompressed before LoadSerialization
                // fills the new object.
                rc = webService.GetTouchTime(ID, ref serializationStr);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    touchTime = new TouchTime();
                    touchTime.LoadSerialization(this.DecompressData(serializationStr));
                }
            }
            return rc;
        }
        /// <summary>
        /// Fetches all touch times for licenseID. As with the Centerpoint views, the caller's list
        /// reference is replaced only on Success.
        /// </summary>
        public WeltaRia.WebCommon.ReturnCodes GetAllTouchTimes(int licenseID, ref TouchTimeList alTouchTimes)
        {
            WeltaRia.WebCommon.ReturnCodes rc = GetAllTouchTimesP(licenseID, ref alTouchTimes);
            if (rc == WeltaRia.WebCommon.ReturnCodes.InvalidSessionID)
            {
                rc = this.LoginUser();
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                    rc = this.GetAllTouchTimesP(licenseID, ref alTouchTimes);
            }
            return rc;
        }
        private WeltaRia.WebCommon.ReturnCodes GetAllTouchTimesP(int licenseID, ref TouchTimeList alTouchTimes)
        {
            WeltaRia.WebCommon.ReturnCodes rc;
            sParadigmPlus.SecureServices webService;
            int? WSVersion;
            if (this.GetSecureServices(out webService, out WSVersion, out rc))
            {
                string serializationStr = String.Empty;

                rc = webService.GetAllTouchTimes(licenseID, ref serializationStr);
                if (rc == WeltaRia.WebCommon.ReturnCodes.Success)
                {
                    // A new TouchTimeList replaces the caller's reference before loading, so no
                    // earlier entries remain.
                    alTouchTimes = new TouchTimeList();
                    alTouchTimes.LoadSerialization(this.DecompressData(serializationStr));
                }
            }
            return rc;
        }

        #endregion


    }
}
