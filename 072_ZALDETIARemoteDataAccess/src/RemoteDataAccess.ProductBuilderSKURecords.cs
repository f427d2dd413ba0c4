/*
 * Calls the remote quote service for two jobs: saving the SKU filter options for a quote, and
 * finding product builder SKU records. Each call first gets a service and its version from
 * GetQuoteService, and only calls it when the version is at least 15 or unknown. The public find
 * method retries once after a fresh login when the session has expired. The file also declares an
 * exception that carries a ReturnCodes value and a property holder for line item master downloads.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;
using System.Web.Services.Protocols;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccess.sQuote;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using Ionic.Zip;
using System.ComponentModel;
using System.Data.SqlClient;
using System.Security;

namespace ZALDETIA.RemoteDataAccess
{
    public partial class RemoteDataAccess : IRemoteDataAccess, IPKTestDataAccess, IResourceSchedulingDataAccess
    {

        /// <summary>
        /// Sends the quote's line item masters, serialized by GetSerialization(true, false), with
        /// its ClientID, TwoStepCompanyID and the four filter options. Unlike the find method, it
        /// does not retry on an expired session. If GetQuoteService fails, the code that call set
        /// in rc is returned.
        /// </summary>
        private ReturnCodes SaveSKUFilteringInformationP(clsQuotation quote, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4)
        {
            ReturnCodes rc;

            QuoteService qs;
            int? serviceVersion;

            if (this.GetQuoteService(out qs, out serviceVersion, out rc, null))
            {

                // A lifted comparison with a null version is false, so the HasValue test is what
                // lets an unknown version through. A version such as 14 returns
                // RDAMETHODNOTIMPLEMENTED without calling the service.
                if (serviceVersion >= 15 || !serviceVersion.HasValue)
                {
                    rc = qs.SaveSKUFilteringInformation(quote.LineItemMasters.GetSerialization(true, false), quote.ClientID, quote.TwoStepCompanyID, FilterOption1, FilterOption2, FilterOption3, FilterOption4);
                }
                else
                {
                    rc = ReturnCodes.RDAMETHODNOTIMPLEMENTED;
                }

            }


            return rc;
        }

        public ReturnCodes FindProductBuilderSKURecords(
            Guid ClientID,
            Guid CompanyID,
            string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4,
            string Description,
            out ProductBuilderRecordList Records )
        {

            Records = new ProductBuilderRecordList();

            //call
            ReturnCodes rc = FindProductBuilderSKURecordsP(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description, out Records);

            //handle
            if (rc == ReturnCodes.InvalidSessionID)
            {
                // An expired session is retried once after a fresh login. If the login fails, its
                // code is returned instead of InvalidSessionID.
                rc = this.LoginUser();
                // The second result is returned as it is, even if it is InvalidSessionID again, so
                // there is at most one retry.
                if (rc == ReturnCodes.Success)
                {
                    rc = FindProductBuilderSKURecordsP(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description, out Records);
                }
            }
            return rc;
        }



        private ReturnCodes FindProductBuilderSKURecordsP(
            Guid ClientID,
            Guid CompanyID,
            string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4,
            string Description,
            out ProductBuilderRecordList Records)
        {
            // On a failed service lookup, an old version or an empty result, the caller gets an
            // empty list, never null.
            Records = new ProductBuilderRecordList();
            
            ReturnCodes rc;
            QuoteService qs;
            string Result = string.Empty;
            int? serviceVersion;

            if (GetQuoteService(out qs, out serviceVersion, out rc, null))
            {


                if (serviceVersion >= 15 || !serviceVersion.HasValue)
                {

                    rc = qs.FindProductBuilderSKURecords(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description, out Result);
                    // Result is parsed only when the call succeeded and returned text, so a
                    // Success with an empty string leaves the list empty.
                    if (rc == ReturnCodes.Success && (!string.IsNullOrEmpty(Result)))
                        Records.LoadSerialization(Result);
                }
                else
                {
                    rc = ReturnCodes.RDAMETHODNOTIMPLEMENTED;
                }


            }


            return rc;

        }


    }


    




    /// <summary>
    /// No constructor sets errorcode, so it keeps its default value unless the code that throws
    /// assigns it.
    /// </summary>
    public class RemoteDataAccessException : Exception
    {
        public ReturnCodes errorcode;
        public RemoteDataAccessException() : base() { }
        public RemoteDataAccessException(string Message) : base(Message) { }
        public RemoteDataAccessException(string Message, Exception InnerException) : base(Message, InnerException) { }
    }

    /// <summary>
    /// Holds data only and has no behavior. No property has an initializer, so ResultingLIMs and
    /// the comparison objects stay null until they are assigned.
    /// </summary>
    public class ThreadedLIMDownloadParameter
    {
        public Guid LimID { get; set; }
        public ReturnCodes ReturnCode { get; set; }
        public QuoteService QS { get; set; }
        public List<clsLineItemMaster> ResultingLIMs { get; set; }
        
        public QuoteUnitConfigurationComparison QUCC { get; set; }
        public QuoteUnitDrawingComparison QUDC { get; set; }
        public Guid QuoteID { get; set; }
    }
}
