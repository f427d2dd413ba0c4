/*
 * Holds a sales order keyed by a quote Guid: order and purchase order numbers, ship-to and bill-to
 * contacts, line items, a quote status, a manufacturing status and a retention billing date. The
 * line item list and the contacts are stored by reference and begin null. Each LineItem also keeps
 * its own SalesOrderNumber and QuoteID, and nothing here keeps those in step with the order's
 * values.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for SalesOrder.
	/// </summary>
	public class SalesOrder
	{
		private Guid m_gQuoteID;
		private string m_sSalesOrderNumber;
		private string m_sPurchaseOrderNumber;
		private ContactInfo m_oShipTo;
		private ContactInfo m_oBillTo;
		private List<LineItem> m_oLineItems;
		private QuoteStatus m_enumQuoteStatus;
        private DateTime m_dtRetentionBillDate;
        public DateTime RetentionBillDate
        {
            get { return m_dtRetentionBillDate; }
            set { m_dtRetentionBillDate = value; }
        }


        public SalesOrder()
		{
			m_gQuoteID = Guid.Empty;
			m_sSalesOrderNumber = null;
			m_sPurchaseOrderNumber = null;
			m_oShipTo = null;
			m_oBillTo = null;
			m_oLineItems = null;
			m_enumQuoteStatus = QuoteStatus.Unknown;
            // ManufacturingStatus, an auto-property, is given ScheduledStatus.Unknown explicitly
            // here, matching QuoteStatus.Unknown for the quote status.
            ManufacturingStatus = ScheduledStatus.Unknown;
            m_dtRetentionBillDate = DateTime.MinValue;
        }

		public Guid QuoteID
		{
			get{ return m_gQuoteID; }
			set{ m_gQuoteID=value; }
		}

		public string SalesOrderNumber
		{
			get{ return m_sSalesOrderNumber; }
			set{ m_sSalesOrderNumber=value; }
		}

		public string PurchaseOrderNumber
		{
			get{ return m_sPurchaseOrderNumber; }
			set{ m_sPurchaseOrderNumber=value; }
		}

		public ContactInfo ShipTo
		{
			get{ return m_oShipTo; }
			set{ m_oShipTo=value; }
		}

		public ContactInfo BillTo
		{
			get{ return m_oBillTo; }
			set{ m_oBillTo=value; }
		}

		public List<LineItem> LineItems
		{
			get{ return m_oLineItems; }
			set{ m_oLineItems=value; }
		}

		public QuoteStatus QuoteStatus
		{
			get{ return m_enumQuoteStatus; }
			set{ m_enumQuoteStatus = value; }
		}

        public ScheduledStatus ManufacturingStatus { get; set; }

		public override string ToString()
		{
			// Displays the sales order number, which is null for a new order.
			return m_sSalesOrderNumber;
		}
	}//eof class
}
