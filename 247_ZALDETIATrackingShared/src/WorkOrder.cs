/*
 * Gathers everything tracked for one work order. This covers links to its line item, sales order
 * and quote; status and flags; quantity and location; shipping, container, invoice and shipment
 * details; dates for each stage; assemblies and schedules; bill of materials, purchased parts,
 * history and back-order records; and return details. It is a plain data holder: every property
 * reads or writes its backing field directly, nothing cross-checks the fields, and lists are held
 * by reference. The constructor fixes a starting state that differs between members, so readers
 * must know which are null and which are empty.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
    /// <summary>
    /// Summary description for WorkOrder.
    /// </summary>
    public class WorkOrder
    {
        private string m_sLineItemImage;
        private int m_sWorkOrderID;
        private string m_sWorkOrderNumber;
        private ScheduledStatus m_eStatus;
        private ConfiguratorTypes m_eConfiguratorType;
        private bool m_bRushOrder;
        private string m_sDescription;
        private int m_iQuantity;
        private string m_sLocation;
        private string m_sSubLocation;
        private string m_sShippingMethodName;
        private Guid m_gShippingMethodID;
        private string m_sTrackingNumber;
        private DateTime m_dtPlanShipDate;
        private DateTime m_dtShipDate;
        private DateTime m_dtLoadDate;
        private DateTime m_dtDateCompleted;
        private DateTime m_dtInvoicedDate;
        private string m_sContainerCode;
        private int m_iContainerID;
        private string m_sLineItemNumber;
        private Guid m_gLineItemID;
        private string m_sSalesOrderNumber;
        private Guid m_gQuoteID;
        private List<Assembly> m_oAssemblies;
        private string m_sComment;
        private bool m_BackOrdered;
        private DateTime m_dtActualDateCompleted;
        private bool m_Rework;
        /// <summary>
        /// StartByDate is an auto-property the constructor never sets, so it begins at
        /// default(DateTime), which equals DateTime.MinValue like the other dates.
        /// </summary>
        public DateTime StartByDate { get; set; }
        /// <summary>
        /// This list is created by a field initializer, which runs before the constructor body; the
        /// constructor does not touch it.
        /// </summary>
        private List<int> m_alInternalShipmentNumbers = new List<int>();
        private List<MasterSchedule> m_alSchedules;
        private List<MultilevelBomWrapper> m_alMultiLevelBOM;
        private List<PurchasePartInfo> m_alPurchasedParts;
        /// <summary>
        /// Initialized inline to Guid.Empty; the constructor leaves it alone.
        /// </summary>
        private Guid m_gSourceLineItemMaster = Guid.Empty;
        private List<History> m_alHistories;
        private List<BackOrder> m_alBackOrderHistory;
        private string m_sShipmentNumber;
        private string m_sShipmentName;
        private string m_sInvoiceNumber;
        /// <summary>
        /// InvoiceTotal is kept as a string, so any text is accepted and no numeric value is
        /// enforced.
        /// </summary>
        private string m_sInvoiceTotal;
        private DateTime m_dtOrderDate;
        /// <summary>
        /// m_oReturnedUnit, m_ReturnLIM, m_PKVersion and m_BOMPKVersion are not set in the
        /// constructor and keep the defaults null, false, 0 and 0.
        /// </summary>
        private ReturnedUnit m_oReturnedUnit;
        private bool m_ReturnLIM;
        private string m_sOtherReturnComment;
        private int m_PKVersion;
        private int m_BOMPKVersion;

        /// <summary>
        /// Nothing in this class changes or compares the two version numbers; they are stored as
        /// given.
        /// </summary>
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

        public ReturnedUnit ReturnedUnit
        {
            get { return m_oReturnedUnit; }
            set { m_oReturnedUnit = value; }
        }

        /// <summary>
        /// This and the other list properties return the stored list itself, and the setters swap
        /// the whole reference. Anything added through a getter therefore changes this work order's
        /// list directly.
        /// </summary>
        public List<int> InternalShipmentNumbers
        {
            get { return m_alInternalShipmentNumbers; }
            set { m_alInternalShipmentNumbers = value; }
        }

        public Guid SourceLineItemMaster
        {
            get { return m_gSourceLineItemMaster; }
            set { m_gSourceLineItemMaster = value; }
        }
        public bool ReturnLIM
        {
            get { return m_ReturnLIM; }
            set { m_ReturnLIM = value; }
        }

        public string ShipmentNumber
        {
            get { return m_sShipmentNumber ; }
			set { m_sShipmentNumber = value ; }
        }

        public string ShipmentName
        {
			get { return m_sShipmentName ; }
			set { m_sShipmentName = value ; }
        }

        public string InvoiceNumber
        {
			get { return m_sInvoiceNumber ; }
			set { m_sInvoiceNumber = value ; }
        }

        public string InvoiceTotal
        {
			get { return m_sInvoiceTotal ; }
			set { m_sInvoiceTotal = value ; }
        }

        public DateTime OrderDate
        {
			get { return m_dtOrderDate ; }
			set { m_dtOrderDate = value ; }
        }

        public List<BackOrder> BackOrderHistory
        {
            get { return m_alBackOrderHistory; }
            set { m_alBackOrderHistory = value; }
        }
        public List<History> Histories
        {
            get { return m_alHistories; }
            set { m_alHistories = value; }
        }

        public List<PurchasePartInfo> PurchasedParts
        {
            get { return m_alPurchasedParts; }
            set { m_alPurchasedParts = value; }
        }

        public List<MultilevelBomWrapper> MultiLevelBOM
        {
            get { return m_alMultiLevelBOM; }
            set { m_alMultiLevelBOM = value; }
        }

        public List<MasterSchedule> Schedules
        {
            get { return m_alSchedules; }
            set { m_alSchedules = value; }
        }

        /// <summary>
        /// ActualDateCompleted and DateCompleted are two separate stored dates; neither is set from
        /// the other.
        /// </summary>
        public DateTime ActualDateCompleted
        {
            get { return m_dtActualDateCompleted; }
            set { m_dtActualDateCompleted = value; }
        }

        /// <summary>
        /// Rework here is separate from LineItem.Rework and AssemblySequence.Rework; setting one
        /// does not change the others.
        /// </summary>
        public bool Rework
        {
            get { return m_Rework; }
            set { m_Rework = value; }
        }

        public string LineItemImage
        {
            get { return m_sLineItemImage; }
            set { m_sLineItemImage = value; }
        }

        public int WorkOrderID
        {
            get { return m_sWorkOrderID; }
            set { m_sWorkOrderID = value; }
        }

        public string WorkOrderNumber
        {
            get { return m_sWorkOrderNumber; }
            set { m_sWorkOrderNumber = value; }
        }

        /// <summary>
        /// Status starts at ScheduledStatus.Unscheduled, whereas SalesOrder.ManufacturingStatus
        /// starts at Unknown.
        /// </summary>
        public ScheduledStatus Status
        {
            get { return m_eStatus; }
            set { m_eStatus = value; }
        }

        public ConfiguratorTypes ConfiguratorType
        {
            get { return m_eConfiguratorType; }
            set { m_eConfiguratorType = value; }
        }

        /// <summary>
        /// RushOrder is the per-order flag; LineItem's HasAnyRushWorkOrders and
        /// HasAnyNonRushWorkOrders are stored separately and are not updated when this changes.
        /// </summary>
        public bool RushOrder
        {
            get { return m_bRushOrder; }
            set { m_bRushOrder = value; }
        }

        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        public int Quantity
        {
            get { return m_iQuantity; }
            set { m_iQuantity = value; }
        }

        /// <summary>
        /// Location and SubLocation start null here, unlike AssemblySequence, where they start as
        /// empty strings.
        /// </summary>
        public string Location
        {
            get { return m_sLocation; }
            set { m_sLocation = value; }
        }

        public string SubLocation
        {
            get { return m_sSubLocation; }
            set { m_sSubLocation = value; }
        }

        public string ShippingMethodName
        {
            get { return m_sShippingMethodName; }
            set { m_sShippingMethodName = value; }
        }

        public Guid ShippingMethodID
        {
            get { return m_gShippingMethodID; }
            set { m_gShippingMethodID = value; }
        }

        public string TrackingNumber
        {
            get { return m_sTrackingNumber; }
            set { m_sTrackingNumber = value; }
        }

        public string LineItemNumber
        {
            get { return m_sLineItemNumber; }
            set { m_sLineItemNumber = value; }
        }

        public Guid LineItemID
        {
            get { return m_gLineItemID; }
            set { m_gLineItemID = value; }
        }

        public string SalesOrderNumber
        {
            get { return m_sSalesOrderNumber; }
            set { m_sSalesOrderNumber = value; }
        }

        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        /// <summary>
        /// The dates from PlanShipDate through InvoicedDate start at DateTime.MinValue. Comparing
        /// against MinValue tells a date never assigned from one that was.
        /// </summary>
        public DateTime PlanShipDate
        {
            get { return m_dtPlanShipDate; }
            set { m_dtPlanShipDate = value; }
        }

        public DateTime ShipDate
        {
            get { return m_dtShipDate; }
            set { m_dtShipDate = value; }
        }

        public DateTime LoadDate
        {
            get { return m_dtLoadDate; }
            set { m_dtLoadDate = value; }
        }

        public DateTime DateCompleted
        {
            get { return m_dtDateCompleted; }
            set { m_dtDateCompleted = value; }
        }

        public string ContainerCode
        {
            get { return m_sContainerCode; }
            set { m_sContainerCode = value; }
        }

        public int ContainerID
        {
            get { return m_iContainerID; }
            set { m_iContainerID = value; }
        }

        public DateTime InvoicedDate
        {
            get { return m_dtInvoicedDate; }
            set { m_dtInvoicedDate = value; }
        }

        public List<Assembly> Assemblies
        {
            get { return m_oAssemblies; }
            set { m_oAssemblies = value; }
        }
        public string Comment
        {
            get { return m_sComment; }
            set { m_sComment = value; }
        }
        /// <summary>
        /// BackOrdered is a single flag independent of BackOrderHistory, so the flag can be false
        /// while the history holds entries.
        /// </summary>
        public bool BackOrdered
        {
            get { return m_BackOrdered; }
            set { m_BackOrdered = value; }
        }

        public string OtherReturnComment
        {
            get { return m_sOtherReturnComment; }
            set { m_sOtherReturnComment = value; }
        }

        /// <summary>
        /// Displays the work order number, which is null until assigned because the constructor
        /// starts it at null.
        /// </summary>
        public override string ToString()
        {
            return m_sWorkOrderNumber;
        }

        /// <summary>
        /// Sets the starting state. Image, container code, comment, shipment, invoice and
        /// return-comment text start as empty strings. Number, description, location, shipping
        /// method, tracking, line item and sales order text start as null, so the string properties
        /// differ in whether they need a null check.
        /// </summary>
        public WorkOrder()
        {
            m_sLineItemImage = string.Empty;
            m_sWorkOrderID = 0;
            m_sWorkOrderNumber = null;
            m_eStatus = ScheduledStatus.Unscheduled;
            m_eConfiguratorType = ConfiguratorTypes.NoConfigurator;
            m_bRushOrder = false;
            m_sDescription = null;
            m_iQuantity = 0;
            m_sLocation = null;
            m_sSubLocation = null;
            m_sShippingMethodName = null;
            m_gShippingMethodID = Guid.Empty;
            m_sTrackingNumber = null;
            m_sLineItemNumber = null;
            m_gLineItemID = Guid.Empty;
            m_sSalesOrderNumber = null;
            m_gQuoteID = Guid.Empty;
            // Assemblies is the one list the constructor leaves null, so it must be checked or
            // assigned before use.
            m_oAssemblies = null;
            m_dtPlanShipDate = DateTime.MinValue;
            m_dtShipDate = DateTime.MinValue;
            m_dtLoadDate = DateTime.MinValue;
            m_dtDateCompleted = DateTime.MinValue;
            m_dtInvoicedDate = DateTime.MinValue;
            m_sContainerCode = string.Empty;
            m_iContainerID = 0;
            m_sComment = "";
            m_BackOrdered = false;
            m_dtActualDateCompleted = DateTime.MinValue;
            m_Rework = false;
            // These five collections start empty so items can be added straight away through their
            // getters.
            m_alSchedules = new List<MasterSchedule>();
            m_alMultiLevelBOM = new List<MultilevelBomWrapper>();
            m_alPurchasedParts = new List<PurchasePartInfo>();
            m_alHistories = new List<History>();
            m_alBackOrderHistory = new List<BackOrder>();
            m_sShipmentNumber = "";
            m_sShipmentName = "";
            m_sInvoiceNumber = "";
            m_sInvoiceTotal = "";
            m_dtOrderDate = DateTime.MinValue;
            m_sOtherReturnComment = "";
        }
    }//eof class
}
