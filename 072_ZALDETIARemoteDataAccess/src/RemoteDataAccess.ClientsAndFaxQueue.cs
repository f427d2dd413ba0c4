/*
 * Forwards client lookups, fax queue reads and writes, quote lookups, EDI string loads and report
 * emails to remote web-service proxies. Each call gets its proxy from GetQuoteService or
 * GetSecureServices, which also supply the return code to pass back when no proxy is available.
 * Most public methods call a private P counterpart and, on InvalidSessionID, call LoginUser and
 * repeat the P call once; GetLockUserNameAndTime does the same steps inline. Results arrive from
 * the service as strings, which are decompressed and turned into a DataSet, a Guid list, a
 * NameGUIDList or a FaxQueueData. Fax bytes are zipped and uploaded through a chunked save, and
 * are read back as base64 pieces that are joined and then unzipped.
 */
using System;
using System.IO;
using System.Data;
using System.Linq;
using System.Xml.Serialization;
using System.Collections.Generic;

using System.Web.Services;
using System.Web.Services.Protocols;

using ZALDETIA;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;
using ZALDETIA.RemoteDataAccess.sQuote;
using ZALDETIA.IDataAccess;


using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.User;

namespace ZALDETIA.RemoteDataAccess
{
	/// <summary>
	/// This is responsible for handling all calls to the database.
	/// </summary>
	public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, IResourceSchedulingDataAccess
    {
        #region Web Methods
        #region RightParadigm Methods

        /// <summary>
        /// Returns the lock holder's name and time for a quote through the two ref strings. If no
        /// QuoteService is available, the strings are left as the caller passed them and the code
        /// set by GetQuoteService is returned.
        /// </summary>
        public ReturnCodes GetLockUserNameAndTime(Guid QuoteID, ref string LockName, ref string LockTime)
        {
            // The lock covers the first call, the login and the retry together, so no other code
            // locking on this instance can run between them.
            lock (this)
            {
                ReturnCodes rc;
                QuoteService pd;

                int? webserviceID;

                // On false, rc already holds the code GetQuoteService set, and that code is
                // returned without a login attempt.
                if (GetQuoteService(out pd, out webserviceID, out rc))
                {
                    rc = pd.GetLockUserNameAndTime(QuoteID, ref LockName, ref LockTime);

                    // InvalidSessionID triggers exactly one login and one retry. If the retry also
                    // returns InvalidSessionID, that code is returned as it is.
                    if (rc == ReturnCodes.InvalidSessionID)
                    {
                        // The login runs only for InvalidSessionID. Any other failure from the
                        // first call is returned at once.
                        rc = LoginUser();

                        if (rc == ReturnCodes.Success)
                        {
                            // The retry writes into the same ref strings, so the values the caller
                            // sees come from the second call.
                            rc = pd.GetLockUserNameAndTime(QuoteID, ref LockName, ref LockTime);
                        }
                    }
                }

                return rc;
            }
        }
        #endregion

        /// <summary>
        /// Every public method below follows the same pattern. Call the private P version, and on
        /// InvalidSessionID log in and call it once more. Any login failure code is returned in place of
        /// InvalidSessionID.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter filter)
        {
            // ClientData is assigned on every path by the P call. On a retry, the value from the
            // first attempt is replaced.
            ReturnCodes rc = GetAllClientsP(out ClientData, filter);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, filter);
                }
            }
            return rc;
        }

        /// <summary>
        /// searchFields is serialized inside the P method, so it must not be null; GetSerialization
        /// on a null reference throws before the service is called.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter filter, SqlSearchList searchFields)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, filter, searchFields);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, filter, searchFields);
                }
            }
            return rc;
        }

        /// <summary>
        /// Maps to the proxy's GetAllClients3. CheckForSubAccounts is passed through unchanged.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter Filter, bool CheckForSubAccounts)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, Filter, CheckForSubAccounts);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, Filter, CheckForSubAccounts);
                }
            }
            return rc;
        }

        /// <summary>
        /// Maps to GetAllClients4, which takes the parent client id in addition to the filter.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter filter, Guid ParentClientID)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, filter, ParentClientID);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, filter, ParentClientID);
                }
            }

            return rc;
        }

        /// <summary>
        /// Maps to GetAllClients5. ExcludeParent is sent alongside ParentClientID, and the service
        /// decides which rows to return.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter filter, Guid ParentClientID, bool ExcludeParent)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, filter, ParentClientID, ExcludeParent);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, filter, ParentClientID, ExcludeParent);
                }
            }
            return rc;
        }

        /// <summary>
        /// Maps to GetAllClients6, which combines the serialized search fields with the sub-account
        /// flag.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, Filter, searchFields, CheckForSubAccounts);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, Filter, searchFields, CheckForSubAccounts);
                }
            }
            return rc;
        }

        /// <summary>
        /// Maps to GetAllClients7, which adds SearchShipAddresses to the arguments of the previous
        /// overload.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, Filter, searchFields, CheckForSubAccounts, SearchShipAddresses);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, Filter, searchFields, CheckForSubAccounts, SearchShipAddresses);
                }
            }
            return rc;
        }

        /// <summary>
        /// Maps to GetAllClients8, which takes the full set of filter, search fields, parent id and
        /// exclude flag.
        /// </summary>
        public ReturnCodes GetAllClients(out DataSet ClientData, ClientFilter filter, SqlSearchList searchFields, Guid ParentClientID, bool ExcludeParent)
        {
            ReturnCodes rc = GetAllClientsP(out ClientData, filter, searchFields, ParentClientID, ExcludeParent);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetAllClientsP(out ClientData, filter, searchFields, ParentClientID, ExcludeParent);
                }
            }
            return rc;
        }

        /// <summary>
        /// nameGuidList is never null on return, because the P method creates an empty list before
        /// contacting the service.
        /// </summary>
        public ReturnCodes GetParentClients(out NameGUIDList nameGuidList)
        {
            ReturnCodes rc = GetParentClientsP(out nameGuidList);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetParentClientsP(out nameGuidList);
                }
            }
            return rc;
        }

        public ReturnCodes GetChildClients(out NameGUIDList nameGuidList)
        {
            ReturnCodes rc = GetChildClientsP(out nameGuidList);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetChildClientsP(out nameGuidList);
                }
            }
            return rc;
        }

        /// <summary>
        /// The list of Guids comes from the service's GetUsersToClients call and is empty when that
        /// call fails.
        /// </summary>
        public ReturnCodes GetUsersToClients(out List<Guid> alList, Guid UserID)
        {
            ReturnCodes rc = GetUsersToClientsP(out alList, UserID);
            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetUsersToClientsP(out alList, UserID);
                }
            }
            return rc;
        }

        /// <summary>
        /// IntegrationID is sent as given. The caller gets an empty list, not null, when nothing is
        /// found or the call fails.
        /// </summary>
        public ReturnCodes GetClientIDsForIntegrationID(out List<Guid> guidList, string IntegrationID)
        {
            ReturnCodes rc = GetClientIDsForIntegrationIDP(out guidList, IntegrationID);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();

                if (rc == ReturnCodes.Success)
                {
                    rc = GetClientIDsForIntegrationIDP(out guidList, IntegrationID);
                }
            }
            return rc;
        }


        /// <summary>
        /// Unlike the other client calls here, this one goes through SecureServices. TimeStamp is
        /// DateTime.MinValue unless the service sets it.
        /// </summary>
        public ReturnCodes GetClientExternalClientSearchUpdateTimeStamp(Guid ClientID, PKVendor vendor, out DateTime TimeStamp)
        {
            ReturnCodes rc = GetClientExternalClientSearchUpdateTimeStampP(ClientID, vendor, out TimeStamp);

            if (rc == ReturnCodes.InvalidSessionID)
            {
                rc = LoginUser();
                if (rc == ReturnCodes.Success)
                {
                    rc = GetClientExternalClientSearchUpdateTimeStampP(ClientID, vendor, out TimeStamp);
                }
            }
            return rc;
        }
        #endregion


        /// <summary>
        /// ClientData is set to null first so the out parameter is assigned even when the proxy is
        /// unavailable. A Success result can still come with a null ClientData if the service
        /// returns no data.
        /// </summary>
        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter filter, SqlSearchList searchFields, Guid ParentClientID, bool ExcludeParent)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            // When this returns false, ret keeps the code GetQuoteService set and the DataSet
            // stays null.
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                // The filter is sent as its integer value, and the search list as its serialized
                // string form.
                ret = pd.GetAllClients8(Convert.ToInt32(filter),
                                        searchFields.GetSerialization(),
                                        ParentClientID,
                                        ExcludeParent,
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    // The service returns compressed binary data inside a string. It is
                    // decompressed first and then rebuilt into a DataSet.
                    ClientData = AdoNetHelper.DeserializeDataSet(DecompressCompressedBinaryData(data));
                }
            }
            return ret;
        }

        /// <summary>
        /// The base overload sends only the filter and uses the proxy's plain GetAllClients.
        /// </summary>
        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter filter)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                // data is written only by the service. It is read only when the call reports
                // Success.
                ret = pd.GetAllClients(Convert.ToInt32(filter), out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet(DecompressCompressedBinaryData(data));
                }
            }
            return ret;
        }

        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter filter, SqlSearchList searchFields)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                ret = pd.GetAllClients2(Convert.ToInt32(filter),
                                        searchFields.GetSerialization(),
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet(DecompressCompressedBinaryData(data));
                }
            }
            return ret;
        }

        /// <summary>
        /// Sends the filter with the sub-account flag. Decoding follows the same steps as the other
        /// GetAllClientsP overloads.
        /// </summary>
        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter Filter, bool CheckForSubAccounts)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                ret = pd.GetAllClients3(Convert.ToInt32(Filter),
                                        CheckForSubAccounts,
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet((DecompressCompressedBinaryData(data)));
                }
            }
            return ret;
        }

        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter filter, Guid ParentClientID)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                ret = pd.GetAllClients4(Convert.ToInt32(filter),
                                        ParentClientID,
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet((DecompressCompressedBinaryData(data)));
                }
            }
            return ret;
        }

        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter filter, Guid ParentClientID, bool ExcludeParent)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                ret = pd.GetAllClients5(Convert.ToInt32(filter),
                                        ParentClientID,
                                        ExcludeParent,
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet((DecompressCompressedBinaryData(data)));
                }
            }
            return ret;
        }

        /// <summary>
        /// Sends the serialized search fields and the sub-account flag, and decodes a compressed
        /// DataSet on Success.
        /// </summary>
        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                ret = pd.GetAllClients6(Convert.ToInt32(Filter),
                                        searchFields.GetSerialization(),
                                        CheckForSubAccounts,
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet((DecompressCompressedBinaryData(data)));
                }
            }
            return ret;
        }

        private ReturnCodes GetAllClientsP(out DataSet ClientData, ClientFilter Filter, SqlSearchList searchFields, bool CheckForSubAccounts, bool SearchShipAddresses)
        {
            ClientData = null;
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                // needs to be string
                string data = null;
                ret = pd.GetAllClients7(Convert.ToInt32(Filter),
                                        searchFields.GetSerialization(),
                                        CheckForSubAccounts,
                                        SearchShipAddresses,
                                        out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    ClientData = AdoNetHelper.DeserializeDataSet((DecompressCompressedBinaryData(data)));
                }
            }
            return ret;
        }

        /// <summary>
        /// alList starts as an empty list, so a failed call hands back an empty list rather than
        /// null.
        /// </summary>
        private ReturnCodes GetUsersToClientsP(out List<Guid> alList, Guid UserID)
        {
            alList = new List<Guid>();
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                string data = null;
                ret = pd.GetUsersToClients(out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    // The service returns UTF-8 text in compressed form, not a binary DataSet. It
                    // is decompressed and parsed into Guids by BaseSerializationHelper.
                    alList = BaseSerializationHelper.LoadSerialization<Guid>(DecompressUTF8Data(data));
                }
            }
            return ret;
        }

        /// <summary>
        /// The list is created empty before the call. LoadSerialization then fills it in place from
        /// the decompressed text.
        /// </summary>
        private ReturnCodes GetParentClientsP(out NameGUIDList nameGuidList)
        {
            nameGuidList = new NameGUIDList();
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                string data = null;
                ret = pd.GetParentClients(out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    nameGuidList.LoadSerialization(DecompressUTF8Data(data));
                }
            }
            return ret;
        }

        /// <summary>
        /// Works like GetParentClientsP but calls the proxy's GetChildClients.
        /// </summary>
        private ReturnCodes GetChildClientsP(out NameGUIDList nameGuidList)
        {
            nameGuidList = new NameGUIDList();
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                string data = null;
                ret = pd.GetChildClients(out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    nameGuidList.LoadSerialization(DecompressUTF8Data(data));
                }
            }
            return ret;
        }

        private ReturnCodes GetClientExternalClientSearchUpdateTimeStampP(Guid ClientID, PKVendor vendor, out DateTime TimeStamp)
        {
            // MinValue is the value returned when the service is unavailable or does not set the
            // time.
            TimeStamp = DateTime.MinValue;
            ReturnCodes ret;
            SecureServices pd;
            int? webserviceID;

            if (GetSecureServices(out pd, out webserviceID, out ret))
            {
                // A null vendor is sent as ID 0. For example,
                // GetClientExternalClientSearchUpdateTimeStamp(id, null, out t) calls the service
                // with vendorID 0.
                int vendorID = vendor == null ? 0 : vendor.ID;
                ret = pd.GetClientExternalClientSearchUpdateTimeStamp2(ClientID, vendorID, out TimeStamp);
            }
            return ret;
        }

        private ReturnCodes GetClientIDsForIntegrationIDP(out List<Guid> guidList, string IntegrationID)
        {
            // Starts with an empty list so that failure paths return an empty list, as in
            // GetUsersToClientsP.
            guidList = new List<Guid>();
            ReturnCodes ret;
            QuoteService pd;
            int? webserviceID;
            if (GetQuoteService(out pd, out webserviceID, out ret))
            {
                string data = null;
                ret = pd.GetClientIDsForIntegrationID(IntegrationID, out data);
                if (ret == ReturnCodes.Success && data != null)
                {
                    guidList = BaseSerializationHelper.LoadSerialization<Guid>(DecompressUTF8Data(data));
                }
            }
            return ret;
        }

        #region FaxLib

		/// <summary>
		/// Reports which format the service uses for fax data. It follows the same single
		/// login-and-retry rule as the client lookups.
		/// </summary>
		public ReturnCodes GetFaxDataType(out FaxDataTypes FaxDataType)
		{
			ReturnCodes rc = GetFaxDataTypeP(out FaxDataType);

			if (rc == ReturnCodes.InvalidSessionID)
			{
				rc = LoginUser();

				if (rc == ReturnCodes.Success)
				{
					rc = GetFaxDataTypeP(out FaxDataType);
				}
			}
			return rc;
		}

		private ReturnCodes GetFaxDataTypeP(out FaxDataTypes FaxDataType)
		{
			// HTML is what callers receive when no SecureServices proxy is available.
			FaxDataType = FaxDataTypes.HTML;
			ReturnCodes ret;
			sParadigmPlus.SecureServices pd;
            int? webserviceID;
			if (GetSecureServices(out pd, out webserviceID, out ret))
			{
				// The PDF start value is replaced by the service's out parameter. FaxDataType
				// therefore reflects the service whenever the proxy exists, whatever code it
				// returns.
				FaxDataTypes faxType = FaxDataTypes.PDF;
				ret = pd.GetFaxDataType(out faxType);
				FaxDataType = faxType;
			}
			return ret;
		}


		/// <summary>
		/// Sends one fax queue record, including its bytes, to the server. Retries once after a
		/// login on InvalidSessionID.
		/// </summary>
		public ReturnCodes SaveFaxQueueData(FaxQueueData faxQueueData )
		{
			ReturnCodes rc = SaveFaxQueueDataP(faxQueueData);
			if(rc == ReturnCodes.InvalidSessionID )
			{
				rc = LoginUser();
				if(rc == ReturnCodes.Success )
				{
					rc = SaveFaxQueueDataP(faxQueueData);
				}
			}
			return rc;
		}

		/// <summary>
		/// Saves in two steps: the fax bytes are uploaded first and return server-side ids, then
		/// the record is saved together with those ids.
		/// </summary>
		private ReturnCodes SaveFaxQueueDataP(FaxQueueData FaxQueueData )
		{
			ReturnCodes ret;
			sQuote.QuoteService pd;
            int? webserviceID;
			if(GetQuoteService(out pd, out webserviceID, out ret))
			{
                byte[] zipData;
                // Bytes already marked as zipped are sent unchanged. Zipping them a second time
                // would store a zip inside a zip.
                if (FaxQueueData.FaxDataIsZipped)
                {
                    zipData = FaxQueueData.FaxData;
                }
                else
                {
                    zipData = Zip.ZipData(FaxQueueData.FaxData);
                }

                long[] remoteFaxQueueBytesIDList = null;
                // The upload is tagged with the record's ID and the FaxReport table. It is
                // expected to fill the ref list with the ids of the stored data.
                this.ZipBinaryDataChunkNSaveToServer(ref remoteFaxQueueBytesIDList, zipData, pd,
                                                     "Uploading Fax Report", 
                                                     FaxQueueData.ID,
                                                     CompressedMessagesNQuotesTables.FaxReport);
              
                // If the upload leaves the list null, the record save is not called and ret keeps
                // the value it had after GetQuoteService.
                if (remoteFaxQueueBytesIDList != null)
                {
                    // The record's serialized form goes with the id list, so the server can link
                    // the record to the uploaded bytes.
                    ret = pd.SaveFaxQueueData(remoteFaxQueueBytesIDList, FaxQueueData.GetSerialization(false));
                }
			}
            else
            {
                // As in GetFaxQueueDataP, a missing service becomes FAILURE, not InvalidSessionID, so
                // SaveFaxQueueData does not log in again for it.
                ret = ReturnCodes.FAILURE;
            }
			return ret;
		}

		/// <summary>
		/// Returns the fax queue entries for a quote filtered by Status. The list is null if the
		/// call does not succeed.
		/// </summary>
		public ReturnCodes GetFaxQueueForDisplay(Guid QuoteID, FaxStatuses Status, out FaxQueueDataList FaxQueueDataList)
		{
			ReturnCodes rc = GetFaxQueueForDisplayP(QuoteID, Status, out FaxQueueDataList);
			if(rc == ReturnCodes.InvalidSessionID)
			{
				rc = LoginUser();
				if(rc == ReturnCodes.Success)
				{
					rc = GetFaxQueueForDisplayP(QuoteID, Status, out FaxQueueDataList);
				}
			}
			return rc;
		}

		private ReturnCodes GetFaxQueueForDisplayP(Guid QuoteID, FaxStatuses Status, out FaxQueueDataList FaxQueueDataList)
		{
			// Null rather than an empty list, so callers must check the return code before using
			// FaxQueueDataList.
			FaxQueueDataList = null;
			ReturnCodes ret;
            int? webserviceID;
			sQuote.QuoteService pd;
			if(GetQuoteService(out pd, out webserviceID, out ret))
			{
				string sFax;
				// QuoteID and Status are both sent to the server. The reply is a serialized list
				// string, not compressed data.
				ret = pd.GetFaxQueueForDisplay(QuoteID, Status, out sFax);
				if(ret == ReturnCodes.Success )
				{
					FaxQueueDataList = new FaxQueueDataList();
					// LoadSerialization runs on any Success, with no check for a null sFax, unlike
					// the client lookups.
					FaxQueueDataList.LoadSerialization(sFax);
				}
			}
			return ret;
		}


        #endregion FaxLib


        #region QuoteLib

        /// <summary>
        /// Looks up a quote id by its design name. The quote id is Guid.Empty unless the service
        /// sets it.
        /// </summary>
        public ReturnCodes FindQuoteByDesignName(string DesignName, bool SetReadOnly, out Guid QuoteID)
		{
			ReturnCodes rc = FindQuoteByDesignNameP(DesignName, SetReadOnly, out QuoteID);
			if(rc == ReturnCodes.InvalidSessionID )
			{
				rc = LoginUser();
				if(rc == ReturnCodes.Success )
				{
					rc = FindQuoteByDesignNameP(DesignName, SetReadOnly, out QuoteID);
				}
			}
			return rc;
		}

		private ReturnCodes FindQuoteByDesignNameP(string designName, bool setReadOnly, out Guid quoteID)
		{
			// new Guid() is Guid.Empty. This is the value callers see when no proxy is available.
			quoteID = new Guid();
			ReturnCodes ret;
			sQuote.QuoteService pd;
            int? webserviceID;
			if(GetQuoteService(out pd, out webserviceID, out ret))
			{
				// setReadOnly is passed through, and how it is applied is decided by the service.
				ret = pd.FindQuoteByDesignName(designName, setReadOnly, out quoteID);
			}
			return ret;
		}

		/// <summary>
		/// Loads the EDI text for one line item. Retries once after a login on InvalidSessionID.
		/// </summary>
		public ReturnCodes LoadEDIString(Guid LineItemID, out string EDIString)
		{
			ReturnCodes rc = LoadEDIStringP(LineItemID, out EDIString);
			if(rc == ReturnCodes.InvalidSessionID)
			{
				rc = LoginUser();
				if(rc == ReturnCodes.Success)
				{
					rc = LoadEDIStringP(LineItemID, out EDIString);
				}
			}
			return rc;
		}


		private ReturnCodes LoadEDIStringP(Guid LineItemID, out string EDIString)
		{
			// Starts as an empty string, so callers get "" rather than null when the proxy is
			// unavailable.
			EDIString = string.Empty;
			ReturnCodes ret;
            int? webserviceID;
			QuoteService pd;
			if(GetQuoteService(out pd, out webserviceID, out ret))
			{
				ret = pd.LoadEDIString(LineItemID, out EDIString);
			}
			return ret;
		}

		/// <summary>
		/// Rebuilds a full fax queue record, including its bytes, from several server calls. The
		/// single login retry runs the whole sequence again from the start.
		/// </summary>
		public ReturnCodes GetFaxQueueData(Guid FaxQueueID, out FaxQueueData FaxQueueData)
		{
			ReturnCodes rc = GetFaxQueueDataP(FaxQueueID, out FaxQueueData);

			if (rc == ReturnCodes.InvalidSessionID)
			{
				rc = LoginUser();
				if (rc == ReturnCodes.Success)
				{
					rc = GetFaxQueueDataP(FaxQueueID, out FaxQueueData);
				}
			}
			return rc;
		}

		/// <summary>
		/// Works in three stages: fetch the record without its bytes, ask the server to split the
		/// bytes into pieces identified by Guids, then download every piece and unzip the joined
		/// result.
		/// </summary>
		private ReturnCodes GetFaxQueueDataP(Guid FaxQueueID, out FaxQueueData FaxQueueData)
		{
			FaxQueueData = null;
			ReturnCodes ret;
			sQuote.QuoteService pd;
            int? webserviceID;
			if (GetQuoteService(out pd, out webserviceID, out ret))
			{
				String sfqd = "";
                Guid[] guidList = null;


                // sfqd is passed by ref and holds the serialized record without its fax bytes when
                // the call succeeds.
                ret = pd.GetFaxQueueDataWithoutFaxData(FaxQueueID, ref sfqd);
				if(ret == ReturnCodes.Success)
				{
					// The record is created and loaded before the byte download. A later failure
					// therefore still leaves a non-null FaxQueueData with no FaxData set, together
					// with a failure code.
					FaxQueueData = new FaxQueueData();
					FaxQueueData.LoadSerialization(sfqd);
                    // The current user and machine ids come from oUser. The server fills guidList
                    // with the ids of the prepared pieces.
                    ret = pd.PreChunkFaxQueueData(FaxQueueID, ref guidList, oUser.UserID, oUser.MachineID);

                    if (ret == ReturnCodes.Success)
                    {
                        MemoryStream ms = new MemoryStream();
                        // Pieces are appended in the order the list gives, so the buffer
                        // reproduces one zip stream only if that order is kept.
                        foreach (Guid remoteBytesID in guidList)
                        {
                            string bytesString = "";
                            // Each piece comes back as a base64 string in bytesString. Guid.Empty
                            // is sent as the fourth argument.
                            ret = pd.GetCompressedQuotePackage(remoteBytesID, oUser.UserID, oUser.MachineID, Guid.Empty, ref bytesString);
                            // Stops at the first failed piece. For example, with ids a, b and c,
                            // if b fails then c is never requested and b's code is returned.
                            if (ret != ReturnCodes.Success)
                                break;
                            // Each piece is decoded from base64 on its own before being written,
                            // so the buffer holds raw zipped bytes.
                            byte[] zippedbytes = Convert.FromBase64String(bytesString);
                            ms.Write(zippedbytes, 0, zippedbytes.Length);
                        }
                        // The buffer is unzipped only when every piece arrived. A partial buffer
                        // is never decompressed.
                        if (ret == ReturnCodes.Success)
                        {
                            FaxQueueData.FaxData = Zip.UnZipDataByte(ms.ToArray());
                        }
                    }
				}
			}
			else
			{
				// A missing proxy is reported as FAILURE, which does not trigger a login in
				// GetFaxQueueData.
				ret = ReturnCodes.FAILURE;
			}

			return ret;

		}

        #endregion QuoteLib
        
        /// <summary>
        /// Sends a report by email for a quote. errorMessage is passed by ref to each attempt, so
        /// after a retry it holds whatever the second attempt left there.
        /// </summary>
        public ReturnCodes SendReportEmail(Guid quoteID, string subject, string emailAddress, 
                                            string fromEmail, string emailMessage, string reportName, 
                                            string reportOptionsXML, Guid submittedByUserID, ref string errorMessage)
        {
            // As in GetLockUserNameAndTime, the lock spans the first attempt, the login and the
            // resend, so they run as one unit for code locking on this instance.
            lock (this)
            {
                ReturnCodes rc = SendReportEmailP(quoteID, subject, emailAddress, fromEmail, 
                                    emailMessage, reportName, reportOptionsXML, submittedByUserID, ref errorMessage);
                if (rc == ReturnCodes.InvalidSessionID)
                {
                    // One login and one resend only. A second InvalidSessionID is returned as it is.
                    rc = LoginUser();
                    if (rc == ReturnCodes.Success)
                    {
                        rc = SendReportEmailP(quoteID, subject, emailAddress, fromEmail, 
                                    emailMessage, reportName, reportOptionsXML, submittedByUserID, ref errorMessage);
                    }
                }
                return rc;
            }
        }
    }
}
