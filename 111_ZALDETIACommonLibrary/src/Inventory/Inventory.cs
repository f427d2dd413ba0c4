/*
 * Plain data holders for vendors, with no database access of their own. Vendor carries contact,
 * accounts-payable, currency, integration and automatic purchase-order settings. Clone copies
 * every one of these into a new, independent Vendor. VendorLimitedInfo keeps only ID, name, number
 * and display values for lightweight lists, and VendorLimitedInfoList groups those objects.
 * VendorLimitedInfo.ToString returns Name, so anything that shows an object through ToString
 * displays the vendor name.
 */
using System.Data.SqlClient;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary.Inventory
{
    #region Class Vendor
    
    /// <summary>
    /// Every property is a value type, a nullable int or a string, so a copied value never shares
    /// mutable state with its source.
    /// </summary>
    public class Vendor
	{

		/// <summary>
		/// Only ID is set explicitly. Strings start null, ints and bools start at zero and false,
		/// the nullable IDs start at null, and MaxTotalPOCost starts at decimal.MaxValue from its
		/// field initializer.
		/// </summary>
		public Vendor()
		{
			m_iID = 0;
		}
		
        /// <summary>
        /// Builds a field-by-field copy. Changing the copy later never affects the original,
        /// because all copied values are immutable strings or value types.
        /// </summary>
        public Vendor Clone()
        {
            // The copy starts from constructor defaults, such as ID 0, null strings and
            // MaxTotalPOCost at decimal.MaxValue. A property that is not listed below therefore
            // keeps its default rather than the source value, so any new property must also be
            // added here.
            Vendor dupVendor = new Vendor();
            dupVendor.ID = this.ID;
            dupVendor.Name = this.Name;
            dupVendor.ContactName = this.ContactName;
            dupVendor.Address1 = this.Address1;
            dupVendor.Address2 = this.Address2;
            dupVendor.City = this.City;
            dupVendor.State = this.State;
            dupVendor.Zip = this.Zip;
            dupVendor.Country = this.Country;
            dupVendor.Phone = this.Phone;
            dupVendor.Fax = this.Fax;
            dupVendor.Email = this.Email;
            // Writes the backing field directly. The result is the same as using the setter,
            // because that setter only stores the value.
            dupVendor.m_POFaxEmailMethod = this.POFaxEmailMethod;
            dupVendor.VendorNumber = this.VendorNumber;
            dupVendor.VendorTermsCode = this.VendorTermsCode;
            // The AP values are read from their backing fields rather than from the getters. Both
            // give the same result, because the getters only return the field.
            dupVendor.APAddress1 = this._APAddress1;
            dupVendor.APAddress2 = this._APAddress2;
            dupVendor.APCity = this._APCity;
            dupVendor.APFax = this._APFax;
            dupVendor.APPhone = this._APPhone;
            dupVendor.APState = this._APState;
            dupVendor.APVendorName = this._APVendorName;
            dupVendor.APVendorNumber = this._APVendorNumber;
            dupVendor.APZip = this._APZip;
            dupVendor.APCountry = this.APCountry;
            dupVendor.CurrencyID = this.CurrencyID;
            dupVendor.IntegrationAssembly = this.IntegrationAssembly;
            dupVendor.IntegrationClass = this.IntegrationClass;
            dupVendor.IntegrationFilePath = this.IntegrationFilePath;
            dupVendor.IntegrationGroup = this.IntegrationGroup;
            dupVendor.MaxTotalPOCost = this.MaxTotalPOCost;
            dupVendor.AutoCreatePTOPurchaseOrders = this.AutoCreatePTOPurchaseOrders;
            dupVendor.AutoPTOPurchaseOrderFreightOnBoardID = this.AutoPTOPurchaseOrderFreightOnBoardID;
            dupVendor.AutoPTOPurchaseOrderReportID = this.AutoPTOPurchaseOrderReportID;
            dupVendor.PurchaseOrderShippingMethodID = this.PurchaseOrderShippingMethodID;
            dupVendor.SendAutoPTOPurchaseOrders = this.SendAutoPTOPurchaseOrders;
            // The unqualified name still reads the source vendor's property, because Clone runs on
            // the instance being copied.
            dupVendor.SeparateAutoPTOPurchaseOrdersBySalesOrder = SeparateAutoPTOPurchaseOrdersBySalesOrder; 
            return dupVendor;
        }

        #region Properties
        
        /// <summary>
        /// Holds 0 on a new Vendor until a caller assigns an ID.
        /// </summary>
        private int m_iID;
        public int ID
		{
			get { return m_iID; }
			set { m_iID = value; }
		}

		private string m_sName;
		public string Name
		{
			get { return m_sName; }
			set { m_sName = value; }
		}

        private string m_sContactName;
        public string ContactName
        {
            get { return m_sContactName; }
            set { m_sContactName = value; }
        }

        private string m_sAddress1;
        public string Address1
        {
            get { return m_sAddress1; }
            set { m_sAddress1 = value; }
        }

        private string m_sAddress2;
        public string Address2
        {
            get { return m_sAddress2; }
            set { m_sAddress2 = value; }
        }

		private string m_sCity;
		public string City 
		{
			get{return m_sCity;}
			set{m_sCity = value;}
		}

		private string m_sState;
		public string State
		{
			get { return m_sState; }
			set { m_sState = value; }
		}

		private string m_sZip;
		public string Zip
		{
			get { return m_sZip; }
			set { m_sZip = value; }
		}

        private string m_sCountry;
        public string Country
        {
            get { return m_sCountry; }
            set { m_sCountry = value; }
        }

		private string m_sPhone;
		public string Phone
		{
			get { return m_sPhone; }
			set { m_sPhone = value; }
		}

		private string m_sFax;
		public string Fax
		{
			get { return m_sFax; }
			set { m_sFax = value; }
		}

		private string m_sEmail;
		public string Email
		{
			get { return m_sEmail; }
			set { m_sEmail = value; }
		}

        /// <summary>
        /// A plain int code with no range check. Any value is stored and is carried over by Clone.
        /// </summary>
        private int m_POFaxEmailMethod;
        public int POFaxEmailMethod
        {
            get { return m_POFaxEmailMethod; }
            set { m_POFaxEmailMethod = value; }
        }

        private string m_sVendorNumber;
        public string VendorNumber
        {
            get { return m_sVendorNumber; }
            set { m_sVendorNumber = value; }
        }

        private string m_sVendorTermsCode;
        public string VendorTermsCode
        {
            get { return m_sVendorTermsCode; }
            set { m_sVendorTermsCode = value; }
        }

        private string _APVendorName;
        public string APVendorName
        {
            get { return _APVendorName; }
            set { _APVendorName = value; }
        }

        private string _APAddress1;
        public string APAddress1
        {
            get { return _APAddress1; }
            set { _APAddress1 = value; }
        }

        private string _APAddress2;
        public string APAddress2
        {
            get { return _APAddress2; }
            set { _APAddress2 = value; }
        }

        private string _APCity;
        public string APCity
        {
            get { return _APCity; }
            set { _APCity = value; }
        }

        private string _APState;
        public string APState
        {
            get { return _APState; }
            set { _APState = value; }
        }

        private string _APZip;
        public string APZip
        {
            get { return _APZip; }
            set { _APZip = value; }
        }

        private string m_sAPCountry;
        public string APCountry
        {
            get { return m_sAPCountry; }
            set { m_sAPCountry = value; }
        }

        private string _APPhone;
        public string APPhone
        {
            get { return _APPhone; }
            set { _APPhone = value; }
        }

        private string _APFax;
        public string APFax
        {
            get { return _APFax; }
            set { _APFax = value; }
        }

        private string _APVendorNumber;
        public string APVendorNumber
        {
            get { return _APVendorNumber; }
            set { _APVendorNumber = value; }
        }

        /// <summary>
        /// Starts at 0 until set. Clone copies it unchanged.
        /// </summary>
        private int m_iCurrencyID;
        public int CurrencyID
        {
            get { return m_iCurrencyID; }
            set { m_iCurrencyID = value; }
        }

        private string m_sIntegrationClass;
        public string IntegrationClass
        {
            get { return m_sIntegrationClass; }
            set { m_sIntegrationClass = value; }
        }

        private string m_sIntegrationAssembly;
        public string IntegrationAssembly
        {
            get { return m_sIntegrationAssembly; }
            set { m_sIntegrationAssembly = value; }
        }

        private string m_sIntegrationFilePath;
        public string IntegrationFilePath
        {
            get { return m_sIntegrationFilePath; }
            set { m_sIntegrationFilePath = value; }
        }

        /// <summary>
        /// An auto-property, unlike its neighbours. Clone still copies it like the others.
        /// </summary>
        public string IntegrationGroup { get; set; }

        /// <summary>
        /// Defaults to decimal.MaxValue rather than zero, so a vendor created without setting this
        /// carries the largest decimal there is.
        /// </summary>
        private decimal m_dMaxTotalPOCost = decimal.MaxValue;
        public decimal MaxTotalPOCost
        {
            get { return m_dMaxTotalPOCost; }
            set { m_dMaxTotalPOCost = value; }
        }

        /// <summary>
        /// Null means no value has been chosen, which is distinct from an ID of 0. The other
        /// nullable IDs below follow the same rule, and Clone carries a null across as is.
        /// </summary>
        private int? m_iPurchaseOrderShippingMethodID = null;
        public int? PurchaseOrderShippingMethodID
        {
            get { return m_iPurchaseOrderShippingMethodID; }
            set { m_iPurchaseOrderShippingMethodID = value; }
        }

        private int? m_iAutoPTOPurchaseOrderFreightOnBoardID = null;
        public int? AutoPTOPurchaseOrderFreightOnBoardID
        {
            get { return m_iAutoPTOPurchaseOrderFreightOnBoardID; }
            set { m_iAutoPTOPurchaseOrderFreightOnBoardID = value; }
        }

        /// <summary>
        /// Defaults to false, as do the other bool settings below. Clone copies each of them.
        /// </summary>
        private bool m_AutoCreatePTOPurchaseOrders;
        public bool AutoCreatePTOPurchaseOrders
        {
            get { return m_AutoCreatePTOPurchaseOrders; }
            set { m_AutoCreatePTOPurchaseOrders = value; }
        }

        private bool m_SeparateAutoPTOPurchaseOrdersBySalesOrder;
        public bool SeparateAutoPTOPurchaseOrdersBySalesOrder
        {
            get { return m_SeparateAutoPTOPurchaseOrdersBySalesOrder; }
            set { m_SeparateAutoPTOPurchaseOrdersBySalesOrder = value; }
        }

        private int? m_iAutoPTOPurchaseOrderReportID = null;
        public int? AutoPTOPurchaseOrderReportID
        {
            get { return m_iAutoPTOPurchaseOrderReportID; }
            set { m_iAutoPTOPurchaseOrderReportID = value; }
        }


        private bool m_SendAutoPTOPurchaseOrders;
        public bool SendAutoPTOPurchaseOrders
        {
            get { return m_SendAutoPTOPurchaseOrders; }
            set { m_SendAutoPTOPurchaseOrders = value; }
        }


        #endregion
    }

    #endregion


    /// <summary>
    /// Reduced vendor record holding only identity and display values. It has no Clone, and it has
    /// no link to a full Vendor object.
    /// </summary>
    public class VendorLimitedInfo
    {
        /// <summary>
        /// Sets ID to 0. Name, VendorNumber and ListDisplay stay null until assigned.
        /// </summary>
        public VendorLimitedInfo()
        {
            m_iID = 0;
        }

        #region Properties

        private int m_iID;
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        private string m_sName;
        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }


        #endregion

        /// <summary>
        /// Returns Name even when ListDisplay is set, and returns null if Name was never assigned.
        /// </summary>
        public override string ToString()
        {
            return m_sName;
        }

        /// <summary>
        /// These auto-properties are not touched by the constructor, so they stay null until
        /// assigned.
        /// </summary>
        public string VendorNumber { get; set; }
        public string ListDisplay { get; set; }
        /// <summary>The vendor key where the Vendor table keys vendors by GUID (GetAllVendorsLimitedInfo); ID stays the integer key.</summary>
        public System.Guid VendorID { get; set; }
    }

    /// <summary>
    /// Adds no members. It only gives List&lt;VendorLimitedInfo&gt; its own type name.
    /// </summary>
    public class VendorLimitedInfoList : List<VendorLimitedInfo>
    {
    }
    
}
