/*
 * Represents a group of work orders tied to one line item and one shipment, carrying shipping
 * address, packaging, quantity, printing and back-order details alongside its WorkOrderList. Most
 * members are plain get/set properties over private fields, and the constructor gives each field a
 * default and the group a fresh ID. CloneMe copies the values into a new instance and clones the
 * work order list. SplitFlag and RemoveEntireGroupFromShipment are computed from the contained
 * work orders. XML serialization passes the public properties, found through reflection, to the
 * BaseSerialization base class and handles the nested work order list itself as a workorderlist
 * element.
 */
using System;
using System.Reflection;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class WorkOrderGroup : BaseSerialization
    {
        #region Private Class Members
        /// <summary>
        /// Drop number; WorkOrderGroupList.SortbyDropNumber orders groups by this value in
        /// descending order.
        /// </summary>
        private int m_iDropNumber = 0;
        private Guid m_gWorkOrderGroupID;
        private int m_iShipmentID;
        private Guid m_gLineItemID;
        private double m_fQuantity;
        private double m_fQyLoaded;
        private int m_iTotalWindowCount;
        private string m_ContainerCode = string.Empty;
        private bool m_bWOManifestPrinted;
        private bool m_bWOPackingSlipPrinted;
        private string m_sNotes;
        private int m_nOrdering;
        private WorkOrderList m_alWorkOrders;
        private int m_iShipmentStatus;
        private string m_sShipmentName;
        private int m_nShipmentNumber;
        private bool m_StatusUpdate = false;
        private string m_ShippingMethod = string.Empty;

        /// <summary>
        /// Backing fields for SalesOrderNumber and WorkOrderGroupNumber.
        /// </summary>
        private string sJDESalesOrderNumber;
        private string sJDEWorkOrderGroupNumber;

        private double m_fPackagingWeight;
        private string m_sPackagingName;
        private ConfiguratorTypes m_oConfiguratorTypes;
        private string m_sShippingName;

        private string m_sShipAddress1;
        private string m_sShipAddress2;
        private string m_sShipAddress3;

        private string m_sShippingCity;
        private string m_sShippingState;
        private string m_sShippingZone2;

        /// <summary>
        /// QuantityManufactured is a whole number, while Quantity, QuantityLoaded and
        /// ShippedQuantity are doubles.
        /// </summary>
        private int m_iQuantityManufactured;

        private Guid m_gClientID;
        private double m_fShippedQuantity;
        private string m_sComment;
        private string m_sLineNumber;

        private ScheduledStatus m_eManufacturingStatus;
        private string m_sShippingETA;
        
        private bool m_bIsFinishPlanning;
        /// <summary>
        /// Null means the hold state has not been set, which is distinct from false; only the
        /// HasHoldWorkOrders setter changes it, and the constructor leaves it null.
        /// </summary>
        private bool? m_HasHoldWorkOrders = null;

        #endregion
        #region Public Class Accessors

        public WorkOrderGroup() 
        {
            // A new group starts with both its manifest and its packing slip marked as printed,
            // and reads that way until these are set to false.
            m_bWOManifestPrinted = true;
			m_bWOPackingSlipPrinted = true;
            m_StatusUpdate = false;
            m_ContainerCode = string.Empty;
            m_ShippingMethod = string.Empty;

            m_iDropNumber = 0;
            m_sShipmentName = "";
            m_iShipmentStatus = 0;
            m_nShipmentNumber = 0;
            // Each construction generates a new ID; inside CloneMe that ID is then overwritten
            // with the source's ID.
            m_gWorkOrderGroupID = System.Guid.NewGuid();
            m_iShipmentID = 0;
            m_gLineItemID = Guid.Empty;
            m_fQuantity = 0;
			m_fQyLoaded = 0;
            m_iTotalWindowCount = 0;
            m_sNotes = "";
            // Ordering starts at -1; WorkOrderGroupList.SortMe sorts ascending by this value, so
            // groups still at -1 come before any group with a non-negative Ordering.
            m_nOrdering = -1;
            // Starts with an empty list, so WorkOrders is non-null after construction, and
            // LoadSerialization keeps this empty list when the XML has no workorderlist content.
            m_alWorkOrders = new WorkOrderList();

            sJDESalesOrderNumber = string.Empty;
            sJDEWorkOrderGroupNumber = string.Empty;
            
            m_fPackagingWeight = 0;
            m_sPackagingName = string.Empty;

            m_sShippingName = string.Empty;

            m_sShipAddress1 = string.Empty;
            m_sShipAddress2 = string.Empty;
            m_sShipAddress3 = string.Empty;

            m_sShippingCity = string.Empty;
            m_sShippingState = string.Empty;
            m_sShippingZone2 = string.Empty;

            m_oConfiguratorTypes = ConfiguratorTypes.NoConfigurator;

            m_iQuantityManufactured = 0;

            m_gClientID = Guid.Empty;
            m_fShippedQuantity = 0;
			m_sComment = "";
			m_sLineNumber = "";

            m_eManufacturingStatus = ScheduledStatus.Unknown;
            m_sShippingETA = "";

            // BackOrderReasonID starts at -1 and BackOrderComment at null, while most string
            // fields here start empty.
            BackOrderReasonID = -1;
            BackOrderComment = null;

            m_bIsFinishPlanning = false;
        }

        #region CloneMe
        public WorkOrderGroup CloneMe()
        {
            // ID is copied, so the clone shares the source's identity rather than keeping the Guid
            // its constructor made. WorkOrders is cloned through WorkOrderList.CloneMe; every
            // other member listed is a string, number, Guid, enum, bool or DateTime and is
            // assigned as is through its public property.
            var newWOG = new WorkOrderGroup
            {
                ShipmentStatus = this.ShipmentStatus,
                ID = this.ID,
                ShipmentID = this.ShipmentID,
                TotalWindowCount = this.TotalWindowCount,
                LineItemID = this.LineItemID,
                Quantity = this.Quantity,
                QuantityLoaded = this.QuantityLoaded,
                Notes = this.Notes,
                Ordering = this.Ordering,
                WorkOrders = this.WorkOrders.CloneMe(),
                ShipmentName = this.ShipmentName,
                ShipmentNumber = this.ShipmentNumber,
                DropNumber = this.DropNumber,
                ContainerCode = this.ContainerCode,
                ShippingMethod = this.ShippingMethod,
                StatusUpdate = this.StatusUpdate,
                ManifestPrinted = this.ManifestPrinted,
                PackingSlipPrinted = this.PackingSlipPrinted,
                SalesOrderNumber = this.SalesOrderNumber,
                WorkOrderGroupNumber = this.WorkOrderGroupNumber,
                PackagingWeight = this.PackagingWeight,
                PackagingName = this.PackagingName,
                ShippingName = this.ShippingName,
                ShipAddress1 = this.ShipAddress1,
                ShipAddress2 = this.ShipAddress2,
                ShipAddress3 = this.ShipAddress3,
                ShippingCity = this.ShippingCity,
                ShippingState = this.ShippingState,
                ShippingEmail = this.ShippingEmail,
                ShippingZone2 = this.ShippingZone2,
                ConfiguratorTypes = this.ConfiguratorTypes,
                QuantityManufactured = this.QuantityManufactured,
                ClientID = this.ClientID,
                ShippedQuantity = this.ShippedQuantity,
                Comment = this.Comment,
                LineNumber = this.LineNumber,
                ManufacturingStatus = this.ManufacturingStatus,
                BackOrderComment = this.BackOrderComment,
                BackOrderReasonID = this.BackOrderReasonID,
                IsFinishPlanning = this.IsFinishPlanning,
                ShippingETA = this.ShippingETA,
                DropStatus = this.DropStatus,
                
                SkippedDeliveryBackOrderReasonID = this.SkippedDeliveryBackOrderReasonID,
                SkippedDeliveryComment = this.SkippedDeliveryComment,
                DropTime = this.DropTime
            };
      

            return newWOG;
        } 
        #endregion

        #endregion

        public bool IsFinishPlanning
        {
            get { return m_bIsFinishPlanning; }
            set { m_bIsFinishPlanning = value; }
        }

        public int BackOrderReasonID { get; set; }

        public string BackOrderComment { get; set; }

        /// <summary>
        /// The Line Item Number is used in both Sales Orders and WorkOrders
        /// </summary>
        public string LineNumber
        {
            get { return m_sLineNumber; }
            set { m_sLineNumber = value; }
        }

        /// <summary>
        /// In the Shipment Mod the ManufacturingStatus shows the Manufacturing Status of a single WorkOrderGroup (Line Item)
        /// </summary>
        public ScheduledStatus ManufacturingStatus
        {
            get { return m_eManufacturingStatus; }
            set { m_eManufacturingStatus = value; }
        }
        /// <summary>
        /// In the Shipment Mod the Shipping ETA is the Delivery Date set by user for delivery to Customer
        /// If the DeliveryStatus is set to None, this DeliveryDate should be empty. User the DropTime instead.
        /// </summary>
        public string ShippingETA
        {
            get { return m_sShippingETA; }
            set { m_sShippingETA = value; }
        }

        /// <summary>
        /// The Delivery Status (None, Skipped, Hold, Expedited)
        /// </summary>
        public CalculatedDeliveryStatus DropStatus { get; set; }
        /// <summary>
        /// Corresponding value with drop status
        /// The final delivery datetime to customer with "1900/1/1" prefix
        /// </summary>
        public DateTime DropTime { get; set; }

        public string Comment
        {
            get { return m_sComment; }
            set { m_sComment = value; }
        }

        /// <summary>
        /// Reads the split state of the first work order only; a null or empty WorkOrders list
        /// gives false.
        /// </summary>
        public bool SplitFlag
        {
            get 
            {
                bool spl = false;
                if (WorkOrders != null && WorkOrders.Count > 0)
                {
                    spl = WorkOrders[0].SplitFlag; 
                }
                return spl;
            }

        }

        public bool StatusUpdate
        {
            get { return m_StatusUpdate; }
            set { m_StatusUpdate = value; }
        }

        /// <summary>
        /// This MUST only be used when shipments are
        /// grouped by their SalesOrders
        /// example: FedEx, PLANTTRANSFER, CUSTOMERPICKUP
        /// </summary>
        public string ShippingMethod 
        {
            get { return m_ShippingMethod; }
            set { m_ShippingMethod = value; }
        }

        /// <summary>
        /// This MUST only be used when shipments are
        /// grouped by their SalesOrders
        /// </summary>
        public string ContainerCode
        {
            get { return m_ContainerCode; }
            set { m_ContainerCode = value; }
        }

        public int DropNumber
        {
            get { return m_iDropNumber; }
            set { m_iDropNumber = value; }
        }

        public int ShipmentNumber
        {
            get { return m_nShipmentNumber; }
            set { m_nShipmentNumber = value; }
        }

        public string ShipmentName
        {
            get { return m_sShipmentName; }
            set { m_sShipmentName = value; }
        }

        public int ShipmentStatus
        {
            get { return m_iShipmentStatus; }
            set { m_iShipmentStatus = value; }
        }

        /// <summary>
        /// Settable, so a loaded or cloned group can take an existing identity in place of the Guid
        /// made at construction.
        /// </summary>
        public Guid ID
        {
            get { return m_gWorkOrderGroupID; }
            set { m_gWorkOrderGroupID = value; }
        }

        public int ShipmentID
        {
            get { return m_iShipmentID; }
            set { m_iShipmentID = value; }
        }

        public Guid LineItemID
        {
            get { return m_gLineItemID; }
            set { m_gLineItemID = value; }
        }

        public double Quantity
        {
            get { return m_fQuantity; }
            set { m_fQuantity = value; }
        }

        public int TotalWindowCount
        {
            get { return m_iTotalWindowCount; }
            set { m_iTotalWindowCount = value; }
        }

        public bool ManifestPrinted
        {
            get { return m_bWOManifestPrinted; }
            set { m_bWOManifestPrinted = value; }
        }

        public bool PackingSlipPrinted
        {
            get { return m_bWOPackingSlipPrinted; }
            set { m_bWOPackingSlipPrinted = value; }
        }

        public double QuantityLoaded
        {
            get { return m_fQyLoaded; }
            set { m_fQyLoaded = value; }
        }

        public string Notes
        {
            get { return m_sNotes; }
            set { m_sNotes = value; }
        }

        public int Ordering
        {
            get { return m_nOrdering; }
            set { m_nOrdering = value; }
        }

        public WorkOrderList WorkOrders
        {
            get { return m_alWorkOrders; }
            set { m_alWorkOrders = value; }
        }

        public string SalesOrderNumber
        {
            get { return sJDESalesOrderNumber; }
            set { sJDESalesOrderNumber = value; }
        }

        public string WorkOrderGroupNumber
        {
            get { return sJDEWorkOrderGroupNumber; }
            set { sJDEWorkOrderGroupNumber = value; }
        }

        public double PackagingWeight
        {
            get { return m_fPackagingWeight; }
            set { m_fPackagingWeight = value; }
        }

        public string PackagingName
        {
            get { return m_sPackagingName; }
            set { m_sPackagingName = value; }
        }
 
        public string ShippingName
        {
            get { return m_sShippingName; }
            set { m_sShippingName = value; }
        }

        public string ShipAddress1
        {
            get { return m_sShipAddress1; }
            set { m_sShipAddress1 = value; }
        }
        public string ShipAddress2
        {
            get { return m_sShipAddress2; }
            set { m_sShipAddress2 = value; }
        }
        public string ShipAddress3
        {
            get { return m_sShipAddress3; }
            set { m_sShipAddress3 = value; }
        }
 

        public string ShippingCity
        {
            get { return m_sShippingCity; }
            set { m_sShippingCity = value; }
        }

        public string ShippingState
        {
            get { return m_sShippingState; }
            set { m_sShippingState = value; }
        }

        /// <summary>
        /// ShippingEmail has no backing field or constructor default, so it starts null, unlike the
        /// other shipping strings, which start empty.
        /// </summary>
        public string ShippingEmail { get; set; }

        public string ShippingZone2
        {
            get { return m_sShippingZone2; }
            set { m_sShippingZone2 = value; }
        }

        public ConfiguratorTypes ConfiguratorTypes
        {
            get { return m_oConfiguratorTypes; }
            set { m_oConfiguratorTypes = value; }
        }

        public int QuantityManufactured
        {
            get { return m_iQuantityManufactured; }
            set { m_iQuantityManufactured = value; }
        }

        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }

        public double ShippedQuantity
        {
            get { return m_fShippedQuantity; }
            set { m_fShippedQuantity = value; }
        }

        public bool? HasHoldWorkOrders
        {
            get { return m_HasHoldWorkOrders; }
            set { m_HasHoldWorkOrders = value; }
        }

        /// <summary>
        /// Auto-properties with no constructor default: SkippedDeliveryBackOrderReasonID starts at
        /// 0 and SkippedDeliveryComment at null, unlike BackOrderReasonID's -1.
        /// </summary>
        public int SkippedDeliveryBackOrderReasonID { get; set; }

        public string SkippedDeliveryComment { get; set; }

        /// <summary>
        /// True when every work order is marked RemoveFromShipment, and also when WorkOrders is
        /// null or empty. The loop stops at the first work order that is not marked; for example,
        /// flags true, false, true give false after checking the second one.
        /// </summary>
        public bool RemoveEntireGroupFromShipment
        {
            get {
                bool remove = true;
                if (WorkOrders != null && WorkOrders.Count > 0)
                {
                    foreach (WorkOrder wo in WorkOrders)
                    {
                        if (!wo.RemoveFromShipment)
                        {
                            remove = false;
                            break;
                        }
                    }
                }
                return remove;
            }
        }



        #region Serialization

        /// <summary>
        /// Two passes over the same XML: BaseSerialization fills the public properties found
        /// through reflection, and only if it reports success is the document parsed again to load
        /// the nested work order list.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] PI = this.GetType().GetProperties();

            if (base.LoadSerialization(sXml, this.GetType(), this, PI))
            {
                XmlDocument oXmlDoc = new XmlDocument();
                oXmlDoc.LoadXml(sXml);
                // The leading // searches the whole document, so the first workorderlist under any
                // workordergroup element is taken; when sXml holds a single group, that is this
                // group's own list.
                XmlNode nodeChildNode = oXmlDoc.DocumentElement.SelectSingleNode("//workordergroup/workorderlist");
                // An absent or text-empty list leaves WorkOrders as it was; otherwise a new list
                // replaces it and loads from the element's OuterXml.
                if (nodeChildNode != null && nodeChildNode.InnerText.Length > 0)
                {
                    WorkOrders = new WorkOrderList();
                    WorkOrders.LoadSerialization(nodeChildNode.OuterXml);
                }
                nodeChildNode = null;
            }
        }

        public void GetSerialization(XmlWriter oXmlTextWriter)
        {

            // Writes one workordergroup element into a writer the caller owns; the caller starts
            // and closes the surrounding document, as WorkOrderGroupList.GetSerialization does.
            oXmlTextWriter.WriteStartElement("workordergroup");

            // GetProperties returns every public property, including computed read-only ones such
            // as SplitFlag and RemoveEntireGroupFromShipment; BaseSerialization decides which of
            // them it writes.
            PropertyInfo[] PI = this.GetType().GetProperties();

            base.GetSerialization(oXmlTextWriter, this.GetType(), this, PI);

            // WorkOrders must not be null here. Its XML is inserted raw after the property values,
            // and LoadSerialization expects to find it as a workorderlist element.
            oXmlTextWriter.WriteRaw(WorkOrders.GetSerialization());

            oXmlTextWriter.WriteEndElement();

        }
        #endregion

    }
}
