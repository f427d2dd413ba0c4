/*
 * Forwards each data-access call to the wrapped m_oRemoteDataAccessSQL object inside a using scope
 * around a new LogMethod, built from that object's MachineID, UserID and ConnectionString plus a
 * literal method name. The LogMethod is created before the forwarded call and disposed when the
 * scope ends, whether the call returns a value, returns void or throws. Arguments, out parameters,
 * return values and exceptions pass through unchanged, and no method here adds checks or state of
 * its own. The methods are independent of each other and need no particular calling order.
 */
using System;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    partial class RemoteDataAccessSQLLogging : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns the wrapped object's bool unchanged; returning from inside the using still
        /// disposes the LogMethod before control leaves the method.
        /// </summary>
        public override bool RemoveTwoStepCompanyAssociationsForCompany (Guid twoStepCompanyId)
        {
            using (new LogMethod (m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString , "RemoveTwoStepCompanyAssociationsForCompany"))
            {

                return m_oRemoteDataAccessSQL.RemoveTwoStepCompanyAssociationsForCompany(twoStepCompanyId);
            
            }
        }

        /// <summary>
        /// The quote and all four filter strings go through exactly as given, nulls included, with
        /// no validation at this layer.
        /// </summary>
        public override bool SaveSKUFilteringInformation(clsQuotation quote, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "SaveSKUFilteringInformation"))
            {

                return m_oRemoteDataAccessSQL.SaveSKUFilteringInformation(quote,FilterOption1,FilterOption2,FilterOption3,FilterOption4);
            }
        }

        /// <summary>
        /// The eight arguments are forwarded by position in the same order; because the four
        /// filters and the identifier and description are all strings, reordering parameters in
        /// either signature would swap them without a compile error.
        /// </summary>
        public override ProductBuilderRecordList FindProductBuilderSKURecords(Guid ClientID, Guid CompanyID, string SKUIdentifier, string FilterOption1, string FilterOption2, string FilterOption3, string FilterOption4, string Description)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "FindProductBuilderSKURecords"))
            {

                return m_oRemoteDataAccessSQL.FindProductBuilderSKURecords(ClientID, CompanyID, SKUIdentifier, FilterOption1, FilterOption2, FilterOption3, FilterOption4, Description);
            }

        }

        /// <summary>
        /// No result comes back, so the LogMethod is disposed as soon as the forwarded update
        /// returns or throws.
        /// </summary>
        public override void UpdateHasLinesThatHaveNotBeenOrdered(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateHasLinesThatHaveNotBeenOrdered"))
            {

                m_oRemoteDataAccessSQL.UpdateHasLinesThatHaveNotBeenOrdered(QuoteID);
            }
        }
        /// <summary>
        /// UseOrderHoldQueue is passed through as is; any difference in behaviour between its true
        /// and false values happens in the wrapped object, not here.
        /// </summary>
        public override void ClearOrderHoldForOrder(Guid QuoteID, Guid UserID, bool UseOrderHoldQueue)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClearOrderHoldForOrder"))
            {

                m_oRemoteDataAccessSQL.ClearOrderHoldForOrder(QuoteID, UserID, UseOrderHoldQueue);
                
            }
        }
        /// <summary>
        /// Only the QuoteID crosses this wrapper; nothing is read back, so callers see success only
        /// as the absence of an exception.
        /// </summary>
        public override void ClearUpdatePKFlag(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ClearUpdatePKFlag"))
            {

                m_oRemoteDataAccessSQL.ClearUpdatePKFlag(QuoteID);

            }
        }
        /// <summary>
        /// The name string matches the method name, so this lock transition appears under its own
        /// label.
        /// </summary>
        public override void TransitionUserQuoteLockToServerProcessingLock(Guid QuoteID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "TransitionUserQuoteLockToServerProcessingLock"))
            {

                m_oRemoteDataAccessSQL.TransitionUserQuoteLockToServerProcessingLock(QuoteID);

            }
        }
        /// <summary>
        /// The out parameters go straight to the wrapped call, which must assign them; if it
        /// throws, the LogMethod is disposed as the exception leaves and the caller never reads the
        /// out values.
        /// </summary>
        public override bool GetClientLockExclusive(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientLockExclusive"))
            {

                return m_oRemoteDataAccessSQL.GetClientLockExclusive(clientID, userID, out  lockedByUserName, out lockedTime);

            }
        }
        /// <summary>
        /// Same pass-through shape as GetClientLockExclusive, with a different name string so the
        /// two lock requests stay distinct.
        /// </summary>
        public override bool GetClientLock(Guid clientID, Guid userID, out string lockedByUserName, out DateTime lockedTime)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientLock"))
            {

                return m_oRemoteDataAccessSQL.GetClientLock(clientID, userID, out lockedByUserName, out lockedTime);
            
            }
        }
        /// <summary>
        /// The bool from the wrapped release comes back unchanged; this layer does not check
        /// whether UserID holds the lock.
        /// </summary>
        public override bool ReleaseClientLock(Guid ClientID, Guid UserID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "ReleaseClientLock"))
            {

                return m_oRemoteDataAccessSQL.ReleaseClientLock(ClientID, UserID);
            }
        }
        /// <summary>
        /// Returns the wrapped check's bool unchanged; the UserID of the logged-in wrapper and the
        /// UserID argument are separate values and only the argument is forwarded.
        /// </summary>
        public override bool CheckClientLock(Guid ClientID, Guid UserID)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "CheckClientLock"))
            {

                return m_oRemoteDataAccessSQL.CheckClientLock(ClientID, UserID);

            }
        }
        /// <summary>
        /// Both settings lists and the group go through by reference, so any changes the wrapped
        /// method makes to them are visible to the caller.
        /// </summary>
        public override void UpdateGroupSecurityAndSecurityPermissions(GroupSecuritys group, SecuritySettingsList newSettings, SecuritySettingsList checkedSettings)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "UpdateGroupSecurityAndSecurityPermissions"))
            {

                m_oRemoteDataAccessSQL.UpdateGroupSecurityAndSecurityPermissions(group, newSettings, checkedSettings);
           
            }
        }
 
        /// <summary>
        /// Runs on the caller's conn and trans so the lookup can share that transaction; this
        /// wrapper neither opens, commits nor disposes them, and the LogMethod receives the wrapped
        /// object's ConnectionString rather than conn.
        /// </summary>
        public override string GetDealerVendorName(int VendorID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetDealerVendorName"))
            {

                return m_oRemoteDataAccessSQL.GetDealerVendorName(VendorID, conn, trans);
            
            }
        }

        /// <summary>
        /// Same conn and trans pass-through as GetDealerVendorName; the string result comes back
        /// unchanged.
        /// </summary>
        public override string GetQuoteNumber(Guid QuoteID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteNumber"))
            {

                return m_oRemoteDataAccessSQL.GetQuoteNumber(QuoteID,conn,trans);
            
            }
        }

        /// <summary>
        /// Forwards ClientID with the caller's connection and transaction, returning the wrapped
        /// object's name string as is.
        /// </summary>
        public override string GetClientName(Guid ClientID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetClientName"))
            {

                return m_oRemoteDataAccessSQL.GetClientName(ClientID,conn,trans);
            
            }
        }

        /// <summary>
        /// Shares the label GetQuoteID with the LineItemID overload below, so both overloads appear
        /// under the same name; overload resolution picks this one for a string argument.
        /// </summary>
        public override Guid GetQuoteID(string QuoteNumber, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteID"))
            {

                return m_oRemoteDataAccessSQL.GetQuoteID(QuoteNumber,conn,trans);
            
            }
        }

        /// <summary>
        /// The UserID argument here is the user to look up and is distinct from
        /// m_oRemoteDataAccessSQL.UserID passed to LogMethod.
        /// </summary>
        public override string GetUserName(Guid UserID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetUserName"))
            {

                return m_oRemoteDataAccessSQL.GetUserName(UserID,conn,trans);
            
            }
        }

        /// <summary>
        /// Forwards companyID with the caller's conn and trans and returns the name unchanged.
        /// </summary>
        public override string GetTwoStepCompanyName(Guid companyID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetTwoStepCompanyName"))
            {

                return m_oRemoteDataAccessSQL.GetTwoStepCompanyName( companyID, conn, trans);
            
            }
        }

        /// <summary>
        /// Unlike most lookups here, the key is an int, as with GetDealerVendorName.
        /// </summary>
        public override string GetPromotionName(int PromotionID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetPromotionName"))
            {

                return m_oRemoteDataAccessSQL.GetPromotionName(PromotionID, conn, trans);
            }
        }

        /// <summary>
        /// Chosen over the string overload when a Guid is passed; it returns the Guid from the
        /// wrapped call unchanged under the same GetQuoteID label.
        /// </summary>
        public override Guid GetQuoteID(Guid LineItemID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetQuoteID"))
            {

                return m_oRemoteDataAccessSQL.GetQuoteID(LineItemID, conn, trans);
            }
        }
        /// <summary>
        /// Forwards shippingMethodID with the caller's connection and transaction.
        /// </summary>
        public override string GetShippingMethodName(Guid shippingMethodID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetShippingMethodName"))
            {

                return m_oRemoteDataAccessSQL.GetShippingMethodName(shippingMethodID, conn, trans);
            }
        }
        /// <summary>
        /// Same pass-through as GetShippingMethodName, keyed by shippingZoneID.
        /// </summary>
        public override string GetShippingZoneName(Guid shippingZoneID, SqlConnection conn, SqlTransaction trans)
        {
            using (new LogMethod(m_oRemoteDataAccessSQL.MachineID, m_oRemoteDataAccessSQL.UserID, m_oRemoteDataAccessSQL.ConnectionString, "GetShippingZoneName"))
            {

                return m_oRemoteDataAccessSQL.GetShippingZoneName(shippingZoneID, conn, trans);
            }
        }
    }
}
