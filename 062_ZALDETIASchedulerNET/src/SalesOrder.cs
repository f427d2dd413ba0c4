/*
 * Holds one sales order: a quote ID, sales and purchase order numbers, client identifiers and
 * names, a shipment number and two status flags. Each is exposed through a get/set property with
 * no checks. The constructor sets most strings to null and the GUIDs to Guid.Empty. BillName
 * starts empty.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// SalesOrder class
    /// </summary>
    public class SalesOrder
    {
        //Members
        private System.Guid m_gQuoteID;
        private string m_sSONumber;
        private string m_sPONumber;
        private System.Guid m_gClientID;
        private string m_sClientIntegrationID;
        private string m_sClientName;             
        private string m_sBillName;
        private int m_iShipmentNumber;
        private bool m_IsOnQueue;        
        /// <summary>
        /// Not set in the constructor, so it starts false as the default for bool.
        /// </summary>
        private bool m_IsCompletelyBillable;

        public SalesOrder()
        {
            m_gQuoteID = System.Guid.Empty; 
            // The order numbers, client integration ID and client name start null; only BillName
            // starts as an empty string, so callers must check the others for null.
            m_sSONumber = null; 
            m_sPONumber = null; 
            m_gClientID = System.Guid.Empty; 
            m_sClientIntegrationID = null;
            m_sClientName = null; 
            m_sBillName= string.Empty;
            // The shipment number starts at 0 until a caller sets it.
            m_iShipmentNumber = 0;
            m_IsOnQueue = false;
        }

        public System.Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        public string SalesOrderNumber
        {
            get { return m_sSONumber; }
            set { m_sSONumber = value; }
        }

        public string PurchaseOrderNumber
        {
            get { return m_sPONumber; }
            set { m_sPONumber = value; }
        }

        public System.Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }


        public string ClientIntegrationID
        {
            get { return this.m_sClientIntegrationID; }
            set { this.m_sClientIntegrationID = value; }
        }
        public string ClientName
        {
            get { return this.m_sClientName; }
            set { this.m_sClientName = value; }
        }

        public string BillName
        {
            get { return m_sBillName; }
            set { m_sBillName = value; }
        }

        public int ShipmentNumber
        {
            get { return m_iShipmentNumber; }
            set { m_iShipmentNumber = value; }
        }

        public bool IsOnQueue
        {
            get { return m_IsOnQueue; }
            set { m_IsOnQueue = value; }
        }

        public bool IsCompletelyBillable
        {
            get { return this.m_IsCompletelyBillable; }
            set { this.m_IsCompletelyBillable = value; }
        }        
    }
}
