/*
 * Carries purchase order search criteria as settable properties, with no logic beyond one flag.
 * Setting SearchStatus also sets SearchStatusSpecified, so a reader can tell a chosen status from
 * the enum's default. Unset criteria take different forms by type: ints start at 0, DateTime
 * values at DateTime.MinValue, and nullable flags and POMethod at null. Strings start at null,
 * except VendorInvoiceNumber and VendorShipment, which start empty.
 */
using System;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public class POSearchData
    {
        /// <summary>
        /// Sets BranchID, VendorID and Confirmed to the values their defaults already give, so the
        /// constructor changes nothing a reader can observe.
        /// </summary>
        public POSearchData()
        {
            iBranchID = 0;
            iVendorID = 0;
            this.Confirmed = null;
        }

        public string WONumber
        {
            get { return sWONumber; }
            set { sWONumber = value; }
        }

        public string VendorInvoiceNumber
        {
            get { return m_sVendorInvoiceNumber; }
            set { m_sVendorInvoiceNumber = value; }
        }

        /// <summary>
        /// These two start as empty strings while the other string criteria start null, so the
        /// unset form of a string criterion differs by property.
        /// </summary>
        private string m_sVendorInvoiceNumber = "";
        private string m_sVendorShipment = string.Empty;
        private string sWONumber;

        public string Comment
        {
            get { return m_sComment; }
            set { m_sComment = value; }
        }
        
        public string PONumber
        {
            get { return sPONumber; }
            set { sPONumber = value; }
        }

        public string PartNumber
        {
            get { return sPartNumber; }
            set { sPartNumber = value; }
        }

        public int BranchID
        {
            get { return iBranchID; }
            set { iBranchID = value; }
        }

        /// <summary>
        /// There is no specified flag for this property, so its unset form is simply the enum's
        /// zero value.
        /// </summary>
        public PurchaseOrderType PurchaseOrderType
        {
            get { return eType; }
            set { eType = value; }
        }

        /// <summary>
        /// Read-only. Only the SearchStatus setter turns it on and nothing turns it off, so once a
        /// status is assigned the instance stays marked as specified.
        /// </summary>
        public bool SearchStatusSpecified
        {
            get { return bSearchStatusSpecified; }
        }
        public PurchaseOrderStatus SearchStatus
        {
            get { return eSearchStatus; }
            // Assigning any value, including the enum's default, marks the status as specified.
            set {
                eSearchStatus = value;
                bSearchStatusSpecified = true;
            }
        }
        public int VendorID
        {
            get { return iVendorID; }
            set { iVendorID = value; }
        }

        /// <summary>
        /// Unset dates read as DateTime.MinValue because DateTime is a value type, and no flag
        /// tells an unset date from one set to that value.
        /// </summary>
        public DateTime StartDate
        {
            get { return dtStartDate; }
            set { dtStartDate = value; }
        }
        public DateTime EndDate
        {
            get { return dtEndDate; }
            set { dtEndDate = value; }
        }

        public DateTime ExpectedStartDate
        {
            get { return dtExpectedStartDate; }
            set { dtExpectedStartDate = value; }
        }
        public DateTime ExpectedEndDate
        {
            get { return dtExpectedEndDate; }
            set { dtExpectedEndDate = value; }
        }

        public DateTime HoldStartDate
        {
            get { return dtHoldStartDate; }
            set { dtHoldStartDate = value; }
        }
        public DateTime HoldEndDate
        {
            get { return dtHoldEndDate; }
            set { dtHoldEndDate = value; }
        }

        public string SONumber
        {
            get { return sSONumber; }
            set { sSONumber = value; }
        }
        public string ClientName
        {
            get { return m_sClientName; }
            set { m_sClientName = value; }
        }

        public string ClientNumber
        {
            get { return m_sClientNumber; }
            set { m_sClientNumber = value; }
        }

        public string POComment
        {
            get { return m_sPOComment; }
            set { m_sPOComment = value; }
        }
        /// <summary>
        /// Starts at the enum's zero value, as enum fields do.
        /// </summary>
        public OutstandingType IsOutstanding
        {
            get { return m_eIsOutstanding; }
            set { m_eIsOutstanding = value; }
        }

        /// <summary>
        /// A string, unlike the int BranchID, and null until set.
        /// </summary>
        public string ParentBranchID
        {
            get { return m_iParentBranchID; }
            set { m_iParentBranchID = value; }
        }

        /// <summary>
        /// Nullable, so null is a third state beside true and false; it is null by default, as are
        /// POMethod and AwaitingAcceptance.
        /// </summary>
        public Nullable<bool> IsSent
        {
            get { return m_IsSent; }
            set { m_IsSent = value; }
        }

        public Nullable<POFaxEmailMethods> POMethod
        {
            get { return m_ePOMethod; }
            set { m_ePOMethod = value; }
        }

        public bool ExcludeNonePOMethod
        {
            get { return m_ExcludeNonePOMethod; }
            set { m_ExcludeNonePOMethod = value; }
        }

        public string VendorShipment
        {
            get { return m_sVendorShipment; }
            set { m_sVendorShipment = value; }
        }

        public Nullable<bool> AwaitingAcceptance
        {
            get { return m_AwaitingAcceptance; }
            set { m_AwaitingAcceptance = value; }
        }

        public bool FilterCancelled
        {
            get { return m_FilterCancelled; }
            set { m_FilterCancelled = value; }
        }

        public System.Nullable<bool> Confirmed
        {
            get;
            set;
        }

        public string ShippingBranches
        {
            get { return m_sShippingBranches; }
            set { m_sShippingBranches = value; }
        }
        public string ManufacturingBranches
        {
            get { return m_sManufacturingBranches; }
            set { m_sManufacturingBranches = value; }
        }

        private int iBranchID;

        /// <summary>
        /// This value only counts as a chosen status together with bSearchStatusSpecified, so the
        /// two should be read as a pair.
        /// </summary>
        private PurchaseOrderStatus eSearchStatus;
        private bool bSearchStatusSpecified;
        private int iVendorID;

        private DateTime dtStartDate;
        private DateTime dtEndDate;

        private DateTime dtExpectedStartDate;
        private DateTime dtExpectedEndDate;

        private DateTime dtHoldStartDate;
        private DateTime dtHoldEndDate;

        private string sPONumber;
        private string sPartNumber;
        private PurchaseOrderType eType;

        private string m_sClientName;
        private string m_sClientNumber;
        private string m_sPOComment;
        private string m_sComment;
        private OutstandingType m_eIsOutstanding;
        private string m_iParentBranchID;
        private bool? m_IsSent;
        private POFaxEmailMethods? m_ePOMethod;
        private bool m_ExcludeNonePOMethod;
        private bool? m_AwaitingAcceptance;
        private bool m_FilterCancelled;
        private string sSONumber;
        private string m_sShippingBranches;
        private string m_sManufacturingBranches;
    }
}
