/*
 * Loads reference data (customer price items, dealer payment terms, tax codes, tax groups and
 * schedules, client tax codes, vendors, workflow statuses and groups, workflows, tasks and an
 * environment GUID) from the SecureServices web service, and saves clients, workflows and tasks
 * through it. Every public method calls a private worker ending in P, and if that returns
 * BadUserNameOrPassword it calls LoginUser once and repeats the worker only when the login
 * succeeds. Each worker gets the service client and its version from GetSecureServices and stops
 * with that method's code when it reports false. Otherwise it exchanges one serialized string with
 * the service: responses pass through DecompressData before LoadSerialization, and requests pass
 * through CompressData for the service version. The two tax code billing fills switch on that
 * version, and the workflow and task methods lock the instance around the whole call-and-retry
 * sequence.
 */
using System;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;

using ZALDETIA.User;
using WeltaRia.WebCommon;
using ZALDETIA.RemoteDataAccess.sParadigmPlus;


namespace ZALDETIA.RemoteDataAccess
{
    /// <summary>
    /// Description of RemoteDataAccess.
    /// </summary>
    public partial class RemoteDataAccess : IRemoteDataAccess, ZALDETIA.IDataAccess.IPKTestDataAccess, ZALDETIA.IDataAccess.IResourceSchedulingDataAccess
    {
        #region Fill Methods

        #region CustomerPriceItems

        /// <summary>
        /// There is no login-retry wrapper for this fill, so a BadUserNameOrPassword code reaches the caller
        /// as is. The list is reset to empty first, so a failure never leaves stale items behind.
        /// </summary>
        private ReturnCodes FillCustomerPriceItemsP(ref CustomerPriceItemList alCustomerPriceItems)
        {
            string strCustomerPriceItems = "";
            alCustomerPriceItems = new CustomerPriceItemList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            // GetSecureServices supplies the service client, its version and a return code
            // together; when it reports false no request is sent, and its code becomes this
            // method's result.
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The service writes the compressed payload into strCustomerPriceItems through an
                // out parameter and reports success or failure through the returned code.
                lrReturnCode = oSecureServices.GetAllCustomerPriceItems(out strCustomerPriceItems);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    // DecompressData turns the service's string back into the serialized text that
                    // LoadSerialization reads, so these two steps must stay in this order and only
                    // run on Success.
                    strCustomerPriceItems = DecompressData(strCustomerPriceItems);
                    alCustomerPriceItems.LoadSerialization(strCustomerPriceItems);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region DealerCustomerPaymentTerms

        /// <summary>
        /// Public call to Fill Dealer-Customer Payment Terms, with login retry mechanism
        /// </summary>
        public ReturnCodes FillDealerCustomerPaymentTerms(out DealerCustomerPaymentTermList dealerCustomerPaymentTermList)
        {
            // The worker assigns a new list through the out parameter on every path, so the caller
            // always receives a list object, even when the code is a failure.
            ReturnCodes lReturnCode = FillDealerCustomerPaymentTermsP(out dealerCustomerPaymentTermList);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                // LoginUser runs only for BadUserNameOrPassword; if it fails, its code is returned
                // and the list from the first attempt is left in place.
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    // The second attempt assigns a new list again, and its code is final even if
                    // it is BadUserNameOrPassword once more, so a call makes at most one re-login.
                    lReturnCode = FillDealerCustomerPaymentTermsP(out dealerCustomerPaymentTermList);
                }
            }
            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for FillDealerCustomerPaymentTerms web service call
        /// </summary>
        private ReturnCodes FillDealerCustomerPaymentTermsP(out DealerCustomerPaymentTermList dealerCustomerPaymentTermList)
        {
            string strDealerCustomerPaymentTermList = "";
            // Created before any service call because the out parameter must be assigned on every
            // path, including when GetSecureServices reports false.
            dealerCustomerPaymentTermList = new DealerCustomerPaymentTermList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The user ID is read from oUser at call time, so a retry after LoginUser sends
                // the ID held then; the string goes by ref and the service fills it.
                lrReturnCode = oSecureServices.GetDealerCustomerPaymentTerms(oUser.UserID, ref strDealerCustomerPaymentTermList);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    // The response is decompressed before deserialization, the same order used by
                    // every fill in this class.
                    strDealerCustomerPaymentTermList = DecompressData(strDealerCustomerPaymentTermList);
                    dealerCustomerPaymentTermList.LoadSerialization(strDealerCustomerPaymentTermList);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region DealerCustomerPaymentTermsLit

        /// <summary>
        /// Public call to Fill Dealer-Customer Payment Terms List, with login retry mechanism
        /// </summary>
        public ReturnCodes FillDealerCustomerPaymentTermsList(out GuidIntList guidIntList)
        {
            // Same single-retry pattern as FillDealerCustomerPaymentTerms, but the result is a
            // GuidIntList filled from a different service method.
            ReturnCodes lReturnCode = FillDealerCustomerPaymentTermsListP(out guidIntList);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillDealerCustomerPaymentTermsListP(out guidIntList);
                }
            }
            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for FillDealerCustomerPaymentTermsList web service call
        /// </summary>
        private ReturnCodes FillDealerCustomerPaymentTermsListP(out GuidIntList guidIntList)
        {
            string strDealerCustomerPaymentTermsList = "";
            // Assigned first so the out parameter holds an empty GuidIntList when the service is
            // unavailable or returns a failure code.
            guidIntList = new GuidIntList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // Like the payment-terms fill, this request is scoped to oUser.UserID.
                lrReturnCode = oSecureServices.GetDealerCustomerPaymentTermsList(oUser.UserID, ref strDealerCustomerPaymentTermsList);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strDealerCustomerPaymentTermsList = DecompressData(strDealerCustomerPaymentTermsList);
                    guidIntList.LoadSerialization(strDealerCustomerPaymentTermsList);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region TaxCodeForBilling

        /// <summary>
        /// Fill tax code for billing. Wraps the _P() method in login retry logic.
        /// </summary>
        public ReturnCodes FillTaxCodeForBilling(ref TaxCodeBillingList taxCodeForBillingList, DateTime earliestChangeDate)
        {
            // The retry applies only to BadUserNameOrPassword. Other failure codes are returned on the
            // first attempt.
            ReturnCodes lReturnCode = FillTaxCodeForBillingP(ref taxCodeForBillingList, earliestChangeDate);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                // Combined with the inner retry in the version 8 and later path of the worker, one
                // call can reach the service up to four times with three logins: two attempts
                // inside each of two worker runs.
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillTaxCodeForBillingP(ref taxCodeForBillingList, earliestChangeDate);
                }
            }

            return lReturnCode;
        }


        /// <summary>
        ///  Used by SOM Billing component to read the tax codes from paradigm
        ///  Typically called during Billing host activation
        /// </summary>
        private ReturnCodes FillTaxCodeForBillingP(ref TaxCodeBillingList taxCodeForBillingList, DateTime earliestChangeDate)
        {
            string strTaxCodeForBillingList = "";
            // The list passed in by ref is discarded without being read; the caller always gets a
            // new list built by this method.
            taxCodeForBillingList = new TaxCodeBillingList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // intServiceVersion is nullable, so a null version makes this lifted comparison
                // false and takes the versioned path, as does 8 or higher; a version of 7 or lower
                // takes the legacy date call.
                if (intServiceVersion < 8)
                {
                    // The legacy call sends the user ID and password explicitly and clamps the
                    // date: an earliestChangeDate below SQLHelper.GetMinSmallDateTime(), such as
                    // DateTime.MinValue, is raised to that minimum, while any later date is sent
                    // unchanged.
                    lrReturnCode = oSecureServices.GetTaxCodeForBillingByDate(ref strTaxCodeForBillingList, oUser.UserID, oUser.Password,
                        (earliestChangeDate < SQLHelper.GetMinSmallDateTime()) ? SQLHelper.GetMinSmallDateTime() : earliestChangeDate);

                    if (lrReturnCode == ReturnCodes.Success)
                    {
                        strTaxCodeForBillingList = DecompressData(strTaxCodeForBillingList);
                        taxCodeForBillingList.LoadSerialization(strTaxCodeForBillingList);
                    }
                }
                else
                {
                    // The versioned path packs the date, without the clamp, into a serialized
                    // input-parameter object and sends no separate credentials.
                    var inputParams = new GetTaxCodeForBillingInputParams(earliestChangeDate);
                    string strOutput = string.Empty;
                    lrReturnCode = oSecureServices.GetTaxCodeForBillingVersioned(inputParams.GetSerialization(), out strOutput);

                    // Retry login if need be
                    if (lrReturnCode == ReturnCodes.BadUserNameOrPassword)
                    {
                        // This inner retry reuses the same oSecureServices instance and
                        // re-serializes the same input parameters after a successful login; a
                        // failed login ends the versioned path with the login's code.
                        lrReturnCode = LoginUser();
                        if (lrReturnCode == ReturnCodes.Success)
                        {
                            lrReturnCode = oSecureServices.GetTaxCodeForBillingVersioned(inputParams.GetSerialization(), out strOutput);
                        }
                    }

                    if (lrReturnCode == ReturnCodes.Success)
                    {
                        // The decompressed text is parsed by the GetTaxCodeBillingOutput
                        // constructor rather than by LoadSerialization on the target list, because
                        // the versioned response has its own output shape.
                        strOutput = DecompressData(strOutput);
                        GetTaxCodeBillingOutput outputObject = new GetTaxCodeBillingOutput(strOutput);

                        // Copy output object over to local TaxCodeBillingList
                        if (outputObject != null && outputObject.TaxCodes != null && outputObject.TaxCodes.Count > 0)
                        {
                            // The list is created again here; when TaxCodes is null or empty this
                            // block is skipped and the caller still receives the empty list made
                            // at the start, with a Success code.
                            taxCodeForBillingList = new TaxCodeBillingList();
                            foreach (TaxCode2 taxCode in outputObject.TaxCodes)
                            {
                                // Each TaxCode2 is copied field by field into a TaxCodeBilling; a
                                // field added to both types must also be copied here, or it is
                                // dropped on the versioned path.
                                TaxCodeBilling taxCodeBilling = new TaxCodeBilling();
                                taxCodeBilling.TaxCodeID = taxCode.TaxCodeID;
                                taxCodeBilling.Code = taxCode.Code;
                                taxCodeBilling.Description = taxCode.Description;
                                taxCodeBilling.Active = taxCode.Active;
                                taxCodeBilling.GroupCode = taxCode.GroupCode;
                                taxCodeBilling.BasisCode = taxCode.BasisCode;
                                taxCodeBilling.Type = taxCode.Type;
                                taxCodeBilling.MustTax = taxCode.MustTax;
                                taxCodeForBillingList.Add(taxCodeBilling);
                            }
                        }
                    }
                }
            }

            return lrReturnCode;
        }

        #region TaxCodeForBillingList

        /// <summary>
        /// Fill GuidInt List of tax codes. Wraps the _P() method in login retry logic.
        /// </summary>
        public ReturnCodes FillTaxCodeForBillingList(ref GuidIntList guidIntListForTaxCode, Guid ClientID, DateTime earliestChangeDate)
        {
            // Same wrapper as FillTaxCodeForBilling, with clientID passed through so both attempts
            // ask for the same client's tax codes.
            ReturnCodes lReturnCode = FillTaxCodeForBillingListP(ref guidIntListForTaxCode, ClientID, earliestChangeDate);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillTaxCodeForBillingListP(ref guidIntListForTaxCode, ClientID, earliestChangeDate);
                }
            }

            return lReturnCode;
        }

        /// <summary>
        ///  Used by SOM Billing component to read the tax codes from paradigm as GuidIntList
        ///  Typically called during Billing host activation
        /// </summary>
        private ReturnCodes FillTaxCodeForBillingListP(ref GuidIntList guidIntListForTaxCode, Guid clientID, DateTime earliestChangeDate)
        {
            string strGuidIntListForTaxCode = "";
            // The caller's list is replaced, not merged, so entries passed in by ref are lost
            // whatever code comes back.
            guidIntListForTaxCode = new GuidIntList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // Same version split as FillTaxCodeForBillingP: version 7 or lower uses the legacy
                // date call, while 8 or higher and a null version use the versioned call.
                if (intServiceVersion < 8)
                {
                    // The legacy call adds clientID to the user ID and password and applies the
                    // same lower clamp to earliestChangeDate.
                    lrReturnCode = oSecureServices.GetTaxCodeForBillingListByDate(ref strGuidIntListForTaxCode, oUser.UserID, oUser.Password, clientID,
                        (earliestChangeDate < SQLHelper.GetMinSmallDateTime()) ? SQLHelper.GetMinSmallDateTime() : earliestChangeDate);

                    if (lrReturnCode == ReturnCodes.Success)
                    {
                        strGuidIntListForTaxCode = DecompressData(strGuidIntListForTaxCode);
                        guidIntListForTaxCode.LoadSerialization(strGuidIntListForTaxCode);
                    }
                }
                else
                {
                    string strOutput = string.Empty;
                    // Here clientID travels inside the serialized input parameters together with
                    // the unclamped date.
                    var inputParams = new GetTaxCodesForClientInputParams(earliestChangeDate, clientID);
                    lrReturnCode = oSecureServices.GetTaxCodesForClientVersioned(inputParams.GetSerialization(), out strOutput);

                    // Retry login if need be
                    if (lrReturnCode == ReturnCodes.BadUserNameOrPassword)
                    {
                        // An inner re-login and one repeat of the versioned request, mirroring the
                        // billing fill; the outer wrapper can then retry the whole worker once
                        // more.
                        lrReturnCode = LoginUser();
                        if (lrReturnCode == ReturnCodes.Success)
                        {
                            lrReturnCode = oSecureServices.GetTaxCodesForClientVersioned(inputParams.GetSerialization(), out strOutput);
                        }
                    }

                    if (lrReturnCode == ReturnCodes.Success)
                    {
                        strOutput = DecompressData(strOutput);
                        // The response is parsed by the GetTaxCodesForClientOutput constructor,
                        // the client-scoped counterpart of GetTaxCodeBillingOutput.
                        GetTaxCodesForClientOutput outputObject = new GetTaxCodesForClientOutput(strOutput);

                        // Copy output object over to local GuidIntList
                        if (outputObject.TaxCodes != null && outputObject.TaxCodes.Count > 0)
                        {
                            // Each TaxCodeClient2 becomes one GuidInt: ClientID goes to GuidKey,
                            // TaxCodeID to IntKey, and Deleted and DisplayTaxCode carry over; no
                            // entries are filtered, so ones marked deleted stay in the list.
                            guidIntListForTaxCode = new GuidIntList();
                            foreach (TaxCodeClient2 taxCode in outputObject.TaxCodes)
                            {
                                GuidInt guidInt = new GuidInt();
                                guidInt.GuidKey = taxCode.ClientID;
                                guidInt.IntKey = taxCode.TaxCodeID;
                                guidInt.Deleted = taxCode.Deleted;
                                guidInt.Display = taxCode.DisplayTaxCode;
                                guidIntListForTaxCode.Add(guidInt);
                            }
                        }
                    }
                }
            }

            return lrReturnCode;
        }

        #endregion

        #endregion
        #region TaxCodeGroups

        /// <summary>
        /// Get the Tax Code Groups. Wraps the _P() method in login retry logic.
        /// </summary>
        public ReturnCodes FillTaxCodeGroups(ref TaxCodeGroupList oTaxGroups, DateTime earliestChangeDate)
        {
            // Single re-login and retry around FillTaxCodeGroupsP; because the worker loads into
            // the caller's list object, both attempts use that same object.
            ReturnCodes lReturnCode = FillTaxCodeGroupsP(ref oTaxGroups, earliestChangeDate);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillTaxCodeGroupsP(ref oTaxGroups, earliestChangeDate);
                }
            }

            return lReturnCode;
        }

        /// <summary>
        /// Get the help for tax code groups from paradigm
        /// </summary>
        private ReturnCodes FillTaxCodeGroupsP(ref TaxCodeGroupList oTaxGroups, DateTime earliestChangeDate)
        {
            // Unlike most workers here, this one does not create a new list: LoadSerialization
            // runs on the object the caller passed, so the caller must supply a non-null
            // TaxCodeGroupList.
            string strOutput = string.Empty;
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The service version is not consulted; the only request shaping is the lower
                // clamp on earliestChangeDate to SQLHelper.GetMinSmallDateTime().
                lrReturnCode = oSecureServices.GetTaxCodeGroupsByDateObj(ref strOutput,
                    (earliestChangeDate < SQLHelper.GetMinSmallDateTime()) ? SQLHelper.GetMinSmallDateTime() : earliestChangeDate);

                if (lrReturnCode == ReturnCodes.Success)
                {
                    strOutput = DecompressData(strOutput);
                    // Called only on Success; on any other code the caller's list is neither
                    // loaded nor replaced.
                    oTaxGroups.LoadSerialization(strOutput);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region TaxCodeSchedules

        /// <summary>
        /// Get the Tax Code Schedules. Wraps the _P() method in login retry logic.
        /// </summary>
        public ReturnCodes FillTaxCodeSchedules(ref TaxCodeScheduleList oTaxSchedules, DateTime earliestChangeDate)
        {
            // Single re-login and retry around FillTaxCodeSchedulesP, which also loads into the
            // caller's own list object.
            ReturnCodes lReturnCode = FillTaxCodeSchedulesP(ref oTaxSchedules, earliestChangeDate);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillTaxCodeSchedulesP(ref oTaxSchedules, earliestChangeDate);
                }
            }

            return lReturnCode;
        }

        /// <summary>
        /// Get the help for tax code schedules from paradigm
        /// </summary>
        private ReturnCodes FillTaxCodeSchedulesP(ref TaxCodeScheduleList oTaxSchedules, DateTime earliestChangeDate)
        {
            // As with tax groups, the caller's TaxCodeScheduleList is loaded in place rather than
            // replaced, so it must be non-null when passed.
            string strOutput = string.Empty;
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The date is clamped the same way as for tax groups before the schedule request
                // is sent.
                lrReturnCode = oSecureServices.GetTaxCodeScheduleByDateObj(ref strOutput,
                    (earliestChangeDate < SQLHelper.GetMinSmallDateTime()) ? SQLHelper.GetMinSmallDateTime() : earliestChangeDate);

                if (lrReturnCode == ReturnCodes.Success)
                {
                    strOutput = DecompressData(strOutput);
                    oTaxSchedules.LoadSerialization(strOutput);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region ClientTaxCodes

        /// <summary>
        /// Public call to Fill ClientTaxCodes, with login retry mechanism
        /// </summary>
        public ReturnCodes FillClientTaxCodes(ref ClientTaxCodeList clientTaxCodeList)
        {
            // Single re-login and retry; each attempt gives the caller a new ClientTaxCodeList.
            ReturnCodes lReturnCode = FillClientTaxCodesP(ref clientTaxCodeList);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillClientTaxCodesP(ref clientTaxCodeList);
                }
            }
            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for FillClientTaxCodes web service call
        /// </summary>
        private ReturnCodes FillClientTaxCodesP(ref ClientTaxCodeList clientTaxCodeList)
        {
            string strClientTaxCode = "";
            // Replaced before the request, so a failure code returns an empty list rather than the
            // list the caller passed.
            clientTaxCodeList = new ClientTaxCodeList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // No user ID, client ID or date goes with this request; the string is passed by
                // ref and filled by the service.
                lrReturnCode = oSecureServices.GetClientTaxCodes(ref strClientTaxCode);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strClientTaxCode = DecompressData(strClientTaxCode);
                    clientTaxCodeList.LoadSerialization(strClientTaxCode);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region Dealer Vendors

        /// <summary>
        /// Fill Dealer Vendors. Wraps the _P() method in login retry logic.
        /// </summary>
        public ReturnCodes FillDealerVendors(ref DealerVendorLoginSyncList list)
        {
            // Single re-login and retry around FillDealerVendorsP; the list is replaced on each
            // attempt.
            ReturnCodes lReturnCode = FillDealerVendorsP(ref list);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillDealerVendorsP(ref list);
                }
            }

            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for FillDealerVendors web service call
        /// </summary>
        private ReturnCodes FillDealerVendorsP(ref DealerVendorLoginSyncList list)
        {
            string strList = "";
            // A new DealerVendorLoginSyncList is assigned first, so the ref argument never keeps
            // its old contents after this call.
            list = new DealerVendorLoginSyncList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // No parameters besides the result string are sent, and the result is decompressed
                // and loaded only on Success.
                lrReturnCode = oSecureServices.GetDealerVendors(ref strList);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strList = DecompressData(strList);
                    list.LoadSerialization(strList);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region PK Vendors

        /// <summary>
        /// Fill PK Vendors. Wraps the _P() method in login retry logic.
        /// </summary>
        public ReturnCodes FillPKVendors(ref PKVendorList list)
        {
            // Single re-login and retry around FillPKVendorsP, following the same pattern as the
            // dealer vendor fill.
            ReturnCodes lReturnCode = FillPKVendorsP(ref list);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillPKVendorsP(ref list);
                }
            }

            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for PKVendors web service call
        /// </summary>
        private ReturnCodes FillPKVendorsP(ref PKVendorList list)
        {
            string strList = "";
            // Replaced before the request so the caller gets an empty PKVendorList on any failure.
            list = new PKVendorList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                lrReturnCode = oSecureServices.GetPKVendors(ref strList);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strList = DecompressData(strList);
                    list.LoadSerialization(strList);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region PK Workflows

        #region WorkflowStatus

        /// <summary>
        /// Public call to get WorkflowStatus, with login retry mechanism
        /// </summary>
        public ReturnCodes FillWorkflowStatuses(ref WorkflowStatusList list)
        {
            // Single re-login and retry; the worker assigns a new WorkflowStatusList on every run.
            ReturnCodes lReturnCode = FillWorkflowStatusesP(ref list);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillWorkflowStatusesP(ref list);
                }
            }
            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for Fill WorkflowStatus web service call
        /// </summary>
        private ReturnCodes FillWorkflowStatusesP(ref WorkflowStatusList list)
        {
            string strlist = "";
            list = new WorkflowStatusList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // Although the service method is named Load rather than Get, it follows the same
                // ref-string, decompress and LoadSerialization steps as the other fills.
                lrReturnCode = oSecureServices.LoadWorkflowStatus(ref strlist);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strlist = DecompressData(strlist);
                    list.LoadSerialization(strlist);
                }
            }

            return lrReturnCode;
        }

        #endregion

        #region WorkflowGrp


        /// <summary>
        /// Public call to get WorkflowGroup, with login retry mechanism
        /// </summary>
        public ReturnCodes FillWorkflowGroups(ref WorkflowGrpList list)
        {
            // Single re-login and retry around FillWorkflowGroupsP, which also gives the caller a
            // new list on each run.
            ReturnCodes lReturnCode = FillWorkflowGroupsP(ref list);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillWorkflowGroupsP(ref list);
                }
            }
            return lReturnCode;
        }

        /// <summary>
        /// Performs grunt work for Fill WorkflowGroup web service call
        /// </summary>
        private ReturnCodes FillWorkflowGroupsP(ref WorkflowGrpList list)
        {
            string strlist = "";
            list = new WorkflowGrpList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // Fills strlist by ref; decompression and loading happen only when the service
                // returns Success.
                lrReturnCode = oSecureServices.LoadWorkflowGroup(ref strlist);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strlist = DecompressData(strlist);
                    list.LoadSerialization(strlist);
                }
            }

            return lrReturnCode;
        }


        #endregion

        #endregion
        #endregion

        #region Save Methods - Single Object Save - SaveClient()

        /// <summary>
        /// Save the specified client object
        /// </summary>
        public ReturnCodes SaveClient(ClientData updateClients, Guid UserID)
        {
            // The save is repeated after a successful re-login. It assumes the BadUserNameOrPassword
            // attempt stored nothing.
            ReturnCodes lrReturnCode = SaveClientP(updateClients, UserID);

            //The request must handle a retry for expired login credentials
            if (lrReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lrReturnCode = LoginUser();
                if (lrReturnCode == ReturnCodes.Success)
                {
                    // SaveClientP rebuilds and recompresses the request on each run, so the retry
                    // sends a freshly serialized copy of the same updateClients object.
                    lrReturnCode = SaveClientP(updateClients, UserID);
                }
            }
            return lrReturnCode;
        }

        private ReturnCodes SaveClientP(ClientData updateClients, Guid UserID)
        {
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The service takes a list, so the single client is wrapped in a one-element
                // ClientDataList and serialized through that client's GetSerialization with the
                // list as argument.
                ClientDataList clientList = new ClientDataList();
                clientList.Add(updateClients);
                string strClientsData = updateClients.GetSerialization(clientList);

                //get environment child code to setup compression
                strClientsData = CompressData(strClientsData, ServiceType.SecureService, intServiceVersion);
                // The payload has already been compressed for SecureService at the returned
                // version, the reverse of the DecompressData step used for responses; UserID is
                // sent as the caller gave it, not taken from oUser.
                lrReturnCode = oSecureServices.SaveClient(strClientsData, UserID);
            }
            return lrReturnCode;
        }

        #endregion

        #region Contact Protection Methods - Call Web Service - GetClientListForContactInfo()

        /// <summary>
        /// Get the list of clients matching the contact info
        /// </summary>
        public ReturnCodes GetClientListForContactInfo(ClientsStruct ContactInfo, ref ClientDataList ClientList)
        {
            // ClientList is passed by ref, and the worker replaces it whenever GetSecureServices
            // reports true.
            ReturnCodes lrReturnCode = GetClientListForContactInfoP(ContactInfo, ref ClientList);

            //The request must handle a retry for expired login credentials
            if (lrReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lrReturnCode = LoginUser();
                if (lrReturnCode == ReturnCodes.Success)
                {
                    lrReturnCode = GetClientListForContactInfoP(ContactInfo, ref ClientList);
                }
            }
            return lrReturnCode;

        }

        private ReturnCodes GetClientListForContactInfoP(ClientsStruct ContactInfo, ref ClientDataList ClientList)
        {

            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The contact details are serialized and then compressed for the service version
                // in the same way as a client save.
                string strContactInfo = ContactInfo.GetSerialization();
                //get environment child code to setup compression
                strContactInfo = CompressData(strContactInfo, ServiceType.SecureService, intServiceVersion);
                string SoldToClients = string.Empty;
                // SoldToClients starts empty and is filled by ref with the compressed list of
                // matching clients.
                lrReturnCode = oSecureServices.GetClientListForContactInfo(strContactInfo, ref SoldToClients);
                // Decompression and loading here do not depend on the returned code, so ClientList
                // is set from whatever text SoldToClients holds after the call.
                SoldToClients = DecompressData(SoldToClients);
                ClientData oClientData = new ClientData();
                // LoadSerialization on a new ClientData returns a ClientDataList, and that
                // returned list replaces the caller's reference.
                ClientList = oClientData.LoadSerialization(SoldToClients);
            }
            return lrReturnCode;
        }

        #endregion

        #region Workflow Functions

        #region Retrieve Methods - Call Web Service - RetrieveAllWorkflowsP()

        /// <summary>
        /// Returns every workflow, with bCustomProcess passed through to the service, and retries
        /// once after a re-login.
        /// </summary>
        public ReturnCodes GetAllWorkflows(ref WorkflowList alWorkflows, bool bCustomProcess)
        {
            // lock (this) holds the instance's monitor across the first call, LoginUser and the
            // retry, so threads sharing this object cannot interleave these workflow and task
            // calls; other methods in this file take no lock.
            lock (this)
            {
                ReturnCodes lReturnCode = this.GetAllWorkflowsP(ref alWorkflows, bCustomProcess);

                //this specific request must handle a retry for expired login credentials
                if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
                {
                    lReturnCode = LoginUser();
                    if (lReturnCode == ReturnCodes.Success)
                    {
                        lReturnCode = GetAllWorkflowsP(ref alWorkflows, bCustomProcess);
                    }
                }
                return lReturnCode;
            }
        }

        private ReturnCodes GetAllWorkflowsP(ref WorkflowList alWorkflows, bool bCustomProcess)
        {
            string strWorkflow = "";
            // Assigned before the request, so the caller receives an empty WorkflowList on any
            // failure.
            alWorkflows = new WorkflowList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // bCustomProcess is forwarded unchanged; this layer does not filter the result.
                lrReturnCode = oSecureServices.GetAllWorkflows(ref strWorkflow, bCustomProcess);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strWorkflow = DecompressData(strWorkflow);
                    alWorkflows.LoadSerialization(strWorkflow);
                }
            }

            return lrReturnCode;
        }

        #endregion
        #region Save Methods - Call Web Service - SaveWorkflow()

        /// <summary>
        /// Saves a workflow under the instance lock, with one re-login and retry; workflowID is
        /// passed by ref so an ID from the service can reach the caller.
        /// </summary>
        public ReturnCodes SaveWorkflow(Workflow workflow, ref int workflowID)
        {
            lock (this)
            {
                ReturnCodes lReturnCode = this.SaveWorkflowP(workflow, ref workflowID);

                //this specific request must handle a retry for expired login credentials
                if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
                {
                    lReturnCode = LoginUser();
                    if (lReturnCode == ReturnCodes.Success)
                    {
                        // The same ref variable is used by both attempts, so the retry sends
                        // whatever value workflowID holds after the first attempt.
                        lReturnCode = this.SaveWorkflowP(workflow, ref workflowID);
                    }
                }

                return lReturnCode;
            }
        }

        private ReturnCodes SaveWorkflowP(Workflow oWorkflow, ref int workflowID)
        {
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // Serialization and compression for the returned service version happen in one
                // expression, so the request is rebuilt on each attempt.
                string strWorkflow = CompressData(oWorkflow.GetSerialization(), ServiceType.SecureService, intServiceVersion);
                lrReturnCode = oSecureServices.SaveWorkflow(strWorkflow, ref workflowID);
            }
            return lrReturnCode;
        }

        #endregion
        #region Delete Methods - Call Web Service - DeleteWorkflow()

        /// <summary>
        /// Deletes by ID under the instance lock, with one re-login and retry.
        /// </summary>
        public ReturnCodes DeleteWorkflow(int iWorkflowID)
        {
            lock (this)
            {
                ReturnCodes lReturnCode = this.DeleteWorkflowP(iWorkflowID);

                //this specific request must handle a retry for expired login credentials
                if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
                {
                    lReturnCode = LoginUser();
                    if (lReturnCode == ReturnCodes.Success)
                    {
                        lReturnCode = DeleteWorkflowP(iWorkflowID);
                    }
                }
                return lReturnCode;
            }
        }

        private ReturnCodes DeleteWorkflowP(int iWorkflowID)
        {
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // Only the integer ID is sent, so neither serialization nor compression is
                // involved.
                lrReturnCode = oSecureServices.DeleteWorkflow(iWorkflowID);
            }
            return lrReturnCode;
        }

        #endregion

        #endregion

        #region Task Functions

        #region Retrieve Methods - Call Web Service - RetrieveAllTasksP()

        /// <summary>
        /// Returns every task, with customProcess passed through to the service, and retries once
        /// after a re-login under the instance lock.
        /// </summary>
        public ReturnCodes GetAllTasks(ref TaskList alTasks, bool customProcess)
        {
            lock (this)
            {
                ReturnCodes lReturnCode = this.GetAllTasksP(ref alTasks, customProcess);

                //this specific request must handle a retry for expired login credentials
                if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
                {
                    lReturnCode = LoginUser();
                    if (lReturnCode == ReturnCodes.Success)
                    {
                        lReturnCode = GetAllTasksP(ref alTasks, customProcess);
                    }
                }
                return lReturnCode;
            }
        }

        private ReturnCodes GetAllTasksP(ref TaskList alTasks, bool customProcess)
        {
            string strTask = "";
            // Replaced before the request so a failure code returns an empty TaskList.
            alTasks = new TaskList();
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // customProcess is forwarded unchanged, and the response is decompressed and
                // loaded only on Success.
                lrReturnCode = oSecureServices.GetAllTasks(ref strTask, customProcess);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    strTask = DecompressData(strTask);
                    alTasks.LoadSerialization(strTask);
                }
            }

            return lrReturnCode;
        }

        /// <summary>
        /// Saves a task under the same instance lock as the workflow methods, with one re-login and
        /// retry; taskID goes by ref to both attempts.
        /// </summary>
        public ReturnCodes SaveTask(Task oTask, ref int taskID)
        {
            lock (this)
            {
                ReturnCodes lReturnCode = this.SaveTaskP(oTask, ref taskID);

                //this specific request must handle a retry for expired login credentials
                if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
                {
                    lReturnCode = LoginUser();
                    if (lReturnCode == ReturnCodes.Success)
                    {
                        lReturnCode = this.SaveTaskP(oTask, ref taskID);
                    }
                }

                return lReturnCode;
            }
        }

        private ReturnCodes SaveTaskP(Task oTask, ref int taskID)
        {
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;
            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // The task is serialized and compressed for the current service version before
                // being sent, and taskID goes by ref so the service can return an ID.
                string strTask = CompressData(oTask.GetSerialization(), ServiceType.SecureService, intServiceVersion);
                lrReturnCode = oSecureServices.SaveTask(strTask, ref taskID);
            }
            return lrReturnCode;
        }

        #endregion

        #endregion

        #region PK New Workflow

        #region Environment Info

        /// <summary>
        /// Reads the environment GUID with one re-login and retry; on failure ParadigmGuid keeps
        /// whatever value the caller passed in.
        /// </summary>
        public ReturnCodes FillEnvironmentInfo(ref Guid ParadigmGuid)
        {
            ReturnCodes lReturnCode = FillEnvironmentInfoP(ref ParadigmGuid);

            //this specific request must handle a retry for expired login credentials
            if (lReturnCode == ReturnCodes.BadUserNameOrPassword)
            {
                lReturnCode = LoginUser();
                if (lReturnCode == ReturnCodes.Success)
                {
                    lReturnCode = FillEnvironmentInfoP(ref ParadigmGuid);
                }
            }

            return lReturnCode;
        }

        /// <summary>
        /// ParadigmGuid is changed only on Success, so the ref argument holds its earlier value
        /// after any failure.
        /// </summary>
        private ReturnCodes FillEnvironmentInfoP(ref Guid ParadigmGuid)
        {
            string strlist = "";
            ReturnCodes lrReturnCode;
            SecureServices oSecureServices;
            int? intServiceVersion;

            if (GetSecureServices(out oSecureServices, out intServiceVersion, out lrReturnCode))
            {
                // This response is not passed through DecompressData; the service's string is used
                // as returned.
                lrReturnCode = oSecureServices.LoadEnvironmentInfo(ref strlist);
                if (lrReturnCode == ReturnCodes.Success)
                {
                    // The Guid(string) constructor throws a FormatException if the text is not in
                    // a valid GUID format, and that exception is not caught here.
                    ParadigmGuid = new Guid(strlist);
                }
            }

            return lrReturnCode;
        }

        #endregion

        #endregion
    }
}
