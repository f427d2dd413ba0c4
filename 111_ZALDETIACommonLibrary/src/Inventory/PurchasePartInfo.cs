/*
 * A plain data holder for one part's purchase order record. It holds the PO number, quantity,
 * cost, assembly, status, purchase, expected and receipt dates, and storage location. It has no
 * behaviour: properties either wrap the private fields declared at the bottom or are
 * auto-properties.
 */
using System;
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary.Inventory
{
    /// <summary>
    /// Holds information about a Part's Purchase Order data
    /// </summary>
    public class PurchasePartInfo
    {
        #region .AccessorMethod-

        /// <summary>
        /// Purchase Order Number
        /// </summary>
        public string PONum { get { return m_sPONum; } set { m_sPONum = value; } }

        /// <summary>
        /// Qty and Cost are double, unlike the decimal quantities and costs used in PartCost.
        /// </summary>
        public double Qty { get { return fQty; } set { fQty = value; } }

        #region .Member Variables-
        public string PartNumber
        {
            get { return sPartNumber; }
            set { sPartNumber = value; }
        }

        public int PartSequence
        {
            get { return iPartSequence; }
            set { iPartSequence = value; }
        }

        public string Assembly
        {
            get { return sAssembly; }
            set { sAssembly = value; }
        }

        public string AssemblyDescription
        {
            get { return sAssemblyDescription; }
            set { sAssemblyDescription = value; }
        }

        /// <summary>
        /// Stored as a plain integer; no meaning for its values is defined here.
        /// </summary>
        public int Status
        {
            get { return iStatus; }
            set { iStatus = value; }
        }

        public DateTime PurchaseDate
        {
            get { return dtPurchaseDate; }
            set { dtPurchaseDate = value; }
        }

        public DateTime ExpectedDate
        {
            get { return dtExpectedDate; }
            set { dtExpectedDate = value; }

        }

        public string Description
        {
            get { return sDescription; }
            set { sDescription = value; }

        }

        public string Comment
        {
            get { return sComment; }
            set { sComment = value; }
        }

        public double Cost
        {
            get { return fCost; }
            set { fCost = value; }
        }

        /// <summary>
        /// Unset dates stay at DateTime.MinValue, the default for these DateTime fields.
        /// </summary>
        public DateTime ActualReceivedDate
        {
            get { return dActualReceivedDate; }
            set { dActualReceivedDate = value; }
        }

        public DateTime LastReceivedDate
        {
            get { return dLastReceivedDate; }
            set { dLastReceivedDate = value; }
        }
        #endregion .MemberData

        /// <summary>
        /// This new property was added to bring back the LOCATION
        /// </summary>
        public string Rack { get; set; }
        /// <summary>
        /// Location fields are auto-properties with no backing field below and start as null.
        /// IsForAlternateAssembly starts false.
        /// </summary>
        public string Slot { get; set; }
        public string Location { get; set; }
        public string SubLocation { get; set; }
        public bool IsForAlternateAssembly { get; set; }
        #endregion .AccessorMethod

        #region .MemberData-
        private string sPartNumber;
        private int iPartSequence;
        private string sAssembly;
        private string sAssemblyDescription;
        private Int32 iStatus;
        private DateTime dtPurchaseDate;
        private DateTime dtExpectedDate;
        private string sDescription;
        private string sComment;
        private double fCost;
        private double fQty;
        private DateTime dActualReceivedDate;
        private DateTime dLastReceivedDate;
        /// <summary>
        /// Only the PO number starts as an empty string. The other string fields start as null.
        /// </summary>
        private string m_sPONum = string.Empty;
        #endregion
    }


}
