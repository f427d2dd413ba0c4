/*
 * Holds one sales-order line: identity and naming for the item and its master, quantities, prices,
 * status codes, configurator details, lock type, two version numbers and the work orders raised
 * for it. Every member is a plain stored value and no property derives another. Flags such as
 * HasAnyRushWorkOrders are therefore not computed from WorkOrders, and whoever fills the object
 * must keep them consistent. The work order list is held by reference and starts null.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for LineItem.
	/// </summary>
	public class LineItem
	{
		private Guid m_gLineItemID;
		private string m_sLineItemName;
		private int m_iLineNumber;
		private int m_iQuantity;
		private string m_sDescription;
		private Guid m_gLineItemMasterID;
		private string m_sLineItemMasterName;
		private int m_iLineItemMasterNumber;
		private string m_sLineItemImage;
		private string m_sLineItemMasterImage;
        /// <summary>
        /// ProductionStatus and ManufacturingStatus are raw integers, not enums, so any int value
        /// is accepted.
        /// </summary>
        private int m_ProductionStatus;
		private string m_sSalesOrderNumber;
		private Guid m_gQuoteID;
		private List<WorkOrder> m_oWorkOrders;
		private int m_iManufacturingStatus;
		private bool m_Rework;
		private Guid m_gConfiguratorID;
        private ConfiguratorTypes m_ConfiguratorType;
        /// <summary>
        /// Quantities and prices are float, so fractional amounts are allowed and sums of them are
        /// subject to binary rounding.
        /// </summary>
        private float m_fInvoicedQuantity;
        private float m_fListPrice;
        private bool m_IsReturn;
        private LineItemLockType m_eLockType;
        /// <summary>
        /// PKVersion and BOMPKVersion are independent integers that start at 0; nothing in this
        /// class increments or compares them.
        /// </summary>
        private int m_PKVersion;
        private int m_BOMPKVersion;
        public int PKVersion
        {
            get { return m_PKVersion; }
            set { m_PKVersion = value; }

        }
        public int BOMPKVersion
        {
            get { return m_BOMPKVersion; }
            set { m_BOMPKVersion = value; }
        }

		public LineItem()
		{
			m_gLineItemID = Guid.Empty;
			m_sLineItemName = null;
			m_iLineNumber = 0;
			m_iQuantity = 0;
			m_sDescription = null;
			m_gLineItemMasterID = Guid.Empty;
			m_sLineItemMasterName = null;
			m_iLineItemMasterNumber = 0;
			m_sLineItemImage = null;
			m_sLineItemMasterImage = null;
			m_sSalesOrderNumber = null;
			m_gQuoteID = Guid.Empty;
            m_ProductionStatus = 0;
			// WorkOrders starts null rather than empty, so code reading it must check for null
			// before iterating.
			m_oWorkOrders = null;
			m_iManufacturingStatus = 0;
			m_Rework = false;
			m_gConfiguratorID = Guid.Empty;
			m_ConfiguratorType = ConfiguratorTypes.NoConfigurator;
            m_fInvoicedQuantity = 0;
            m_PKVersion = 0;
            // m_fListPrice, m_IsReturn and m_eLockType are not assigned here and keep the language
            // defaults: 0, false and the enum's zero value.
            m_BOMPKVersion = 0;
		}

		public Guid ConfiguratorID
		{
			get{ return m_gConfiguratorID; }
			set{ m_gConfiguratorID=value; }
		}

		public ConfiguratorTypes ConfiguratorType
		{
			get{ return m_ConfiguratorType; }
			set{ m_ConfiguratorType=value; }
		}

		/// <summary>
		/// Both flags can be true at once, e.g. a line with one rush and one non-rush work order,
		/// since each is set independently.
		/// </summary>
		public bool HasAnyRushWorkOrders { get; set; }

		public bool HasAnyNonRushWorkOrders { get; set; }

		public bool Rework
		{
			get{ return m_Rework; }
      		set{ m_Rework = value; }
		}

		public Guid LineItemID
		{
			get{ return m_gLineItemID; }
      		set{ m_gLineItemID=value; }
		}

		public string LineItemName
		{
			get{ return m_sLineItemName; }
      		set{ m_sLineItemName=value; }
		}

        public int ProductionStatus
        {
            get { return m_ProductionStatus; }
            set { m_ProductionStatus = value; }
        }

		public int ManufacturingStatus
		{
			get{ return m_iManufacturingStatus; }
      		set{ m_iManufacturingStatus = value; }
		}

		public int LineNumber
		{
			get{ return m_iLineNumber; }
      		set{ m_iLineNumber=value; }
		}

		public int Quantity
		{
      		get{ return m_iQuantity; }
      		set{ m_iQuantity=value; }
		}

		public string Description
		{
			get{ return m_sDescription; }
      		set{ m_sDescription=value; }
		}

		public Guid LineItemMasterID
		{
      		get{ return m_gLineItemMasterID; }
      		set{ m_gLineItemMasterID=value; }
		}

		public string LineItemMasterName
		{
      		get{ return m_sLineItemMasterName; }
      		set{ m_sLineItemMasterName=value; }
		}

		public int LineItemMasterNumber
		{
			get{ return m_iLineItemMasterNumber; }
			set{ m_iLineItemMasterNumber=value; }
		}

		public string LineItemImage
		{
			get{ return m_sLineItemImage; }
      		set{ m_sLineItemImage=value; }
		}

		public string LineItemMasterImage
		{
			get{ return m_sLineItemMasterImage; }
			set{ m_sLineItemMasterImage=value; }
		}

		public string SalesOrderNumber
		{
      		get{ return m_sSalesOrderNumber; }
      		set{ m_sSalesOrderNumber=value; }
		}

		public Guid QuoteID
		{
      		get{ return m_gQuoteID; }
      		set{ m_gQuoteID=value; }
		}

		public List<WorkOrder> WorkOrders
		{
      		get{ return m_oWorkOrders; }
      		set{ m_oWorkOrders=value; }
		}
		
        public float InvoicedQuantity 
        {
            get{ return m_fInvoicedQuantity; }
            set { m_fInvoicedQuantity = value; }
        }

        public float ListPrice
        {
    		get{ return m_fListPrice; }
    		set{ m_fListPrice = value; }
        }

        /// <summary>
        /// DealerPrice and CustomerPrice are auto-properties starting at 0 alongside ListPrice.
        /// </summary>
        public float DealerPrice { get; set; }

        public float CustomerPrice { get; set; }

        public bool IsReturn
        {
            get { return m_IsReturn; }
            set { m_IsReturn = value; }

        }

        public LineItemLockType LockType
        {
            get { return m_eLockType; }
            set { m_eLockType = value; }
        }

		public override string ToString()
		{
			return LineItemMasterNumber.ToString() + "-" + LineNumber.ToString();
		}

	}//eof class
}
