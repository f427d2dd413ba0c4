/*
 * Holds one scheduled work order's schedule, shipping, packing-slip and status data, and the
 * comparers that order lists of work orders. The constructor gives the strings the sorts use empty
 * values, sets ItemNumber to -1 and gives the order an empty BOM list. LoadSerialization and
 * GetSerialization pass every public property of the runtime type to BaseSerialization by
 * reflection. CloneMe makes a copy whose BOM list is its own. Each sort class supplies a single
 * key through Key, and clsSortBase compares two keys with Comparer.Default, negating the result
 * for the Desc subclasses.
 */
using System;
using System.Collections;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// One work order on the schedule: what WorkOrderList sorts, filters and serializes. The
    /// scalar properties go to XML through BaseSerialization as a workorder element; the BOM and
    /// the multilevel BOM are not serialized.
    /// </summary>
    public class WorkOrder : BaseSerialization
    {
        /// <summary>
        /// Only the strings listed below start empty. JobName, Room, the bill, ship and shipping
        /// address fields, the PO fields and others start null.
        /// </summary>
        public WorkOrder()
        {
            // Chained assignment sets all four properties to the same empty string in one
            // statement.
            WorkOrderNumber = QuoteNumber = SalesOrderNumber = LineNumber = String.Empty;
            BillName = BillState = ShipName = ShipState = String.Empty;
            ShippingName = ShippingState = ShippingZone = ShippingZone2 = String.Empty;
            ShippingBranch = ShippingIntegrationID = Category = RunName = String.Empty;
            // ItemNumber starts at -1, so under clsSortByItemNumber an order whose number was
            // never set sorts before any order numbered 0 or higher.
            ItemNumber = -1;
            // BOM starts as an empty list so clsSortByBomItem can loop over it at once.
            // MultiLevelBom starts null, which clsSortByMultilevelBomInstruction checks for.
            BOM = new BOMItemList();
        }

        public int WorkOrderID { get; set; }
        public string WorkOrderNumber { get; set; }
        public string QuoteNumber { get; set; }
        public string SalesOrderNumber { get; set; }
        /// <summary>Line item master and line item numbers, as "1-2".</summary>
        public string LineNumber { get; set; }
        /// <summary>
        /// This is an int key, so the item-number sorts compare it as a number: 2 sorts before 10.
        /// </summary>
        public int ItemNumber { get; set; }
        public string Category { get; set; }
        public string BillName { get; set; }
        public string BillState { get; set; }
        public string ShipName { get; set; }
        public string ShipState { get; set; }
        public string ShippingName { get; set; }
        public string ShippingState { get; set; }
        public string ShippingZone { get; set; }
        public string ShippingZone2 { get; set; }
        public string ShippingBranch { get; set; }
        public string ShippingIntegrationID { get; set; }
        public string RunName { get; set; }
        public int ManufacturerLeadtime { get; set; }
        public int ProcurementLeadtime { get; set; }
        /// <summary>
        /// Date properties that are never set stay at DateTime.MinValue, so those orders come first
        /// in the ascending date sorts and last in the Desc ones.
        /// </summary>
        public DateTime OrderByDate { get; set; }
        public DateTime RequestDate { get; set; }
        public DateTime StartByDate { get; set; }
        public DateTime PlanShipDate { get; set; }
        public DateTime ShipDate { get; set; }
        /// <summary>
        /// Both status enums compare by their underlying numeric values in the status sorts, not by
        /// their names.
        /// </summary>
        public PurchasedStatus CurrentPurchaseStatus { get; set; }
        public ScheduledStatus CurrentScheduledStatus { get; set; }
        public ConfiguratorTypes ConfiguratorType { get; set; }
        // Named by 062 (Shipment sums it into the trailer load); loaded with the work order.
        public double TotalWeight { get; set; }
        // Named by 062 (MyUtilities: trailer area load, and whether work orders share a shipping zone and method).
        public decimal TotalArea { get; set; }
        /// <summary>
        /// These Guids stay Guid.Empty until they are set.
        /// </summary>
        public Guid ShippingZone2ID { get; set; }
        public Guid ShippingMethod2ID { get; set; }
        public int PKVersion { get; set; }
        public int DropNumber { get; set; }
        /// <summary>
        /// Checked is the key of clsSortBySelected. Comparer.Default puts false before true, so the
        /// ascending sort lists unselected orders first.
        /// </summary>
        public bool Checked { get; set; }
        public bool RemoveFromShipment { get; set; }
        public bool SplitFlag { get; set; }
        // Named by 104 (the load quantity dialog): the order's own quantity, and whether it is loaded on a trailer.
        public double WorkOrderQty { get; set; }
        public bool IsLoaded { get; set; }
        // Named by 135 (the completion date change): when the order was completed; MinValue while it is not.
        public DateTime CompletedDate { get; set; }
        // Named by 189 (the work order manager) and 104 (the shipping screens): the line item the order is made for, its
        // quantity, a split record's place among the line's unit records, the load date, the dates as shown, a return.
        public Guid LineItemID { get; set; }
        public double Quantity { get; set; }
        public double WorkOrderIndex { get; set; }
        public DateTime LoadDate { get; set; }
        public string WOLoadDate { get; set; }
        public string WOCompletedDate { get; set; }
        public bool IsReturn { get; set; }
        /// <summary>The order's assembly sequences (AssemblySequence), read when its split into assemblies is chosen (104).</summary>
        public ArrayList Assemblies { get; set; }
        // Shown by 104's shipment forms: the customer's purchase order, the ship-to address's first line and city, the
        // second shipping method's name.
        public string PONumber { get; set; }
        public string ShipAddress1 { get; set; }
        public string ShippingCity { get; set; }
        public string ShippingMethod2 { get; set; }
        // Read by 104's shipment's work order groups (AddEditShipmentControl): the order's client and quote, windows,
        // weight without packaging and its packaging, the branch it stands at, printed flags, split assemblies.
        public Guid ClientID { get; set; }
        public Guid QuoteID { get; set; }
        public int WindowCount { get; set; }
        public double Weight { get; set; }
        public string PackagingID { get; set; }
        /// <summary>
        /// PackagingName and the other properties given an initializer start as "", while
        /// PackagingID starts null.
        /// </summary>
        public string PackagingName { get; set; } = string.Empty;
        public double PackagingWeight { get; set; }
        public string Location { get; set; } = string.Empty;
        public int WOManifestPrinted { get; set; }
        public int WOPackingSlipPrinted { get; set; }
        public bool HasSplitAssembly { get; set; }
        // Read by 104's shipping list (BaseShippingControl): back ordered, rush, invoiced, the client's bill name, the
        // order's windows in all, its own ship zone, the tax exemptions of the dealer and the customer, whether it has a BOM.
        public bool BackOrdered { get; set; }
        public bool RushOrder { get; set; }
        public bool Invoiced { get; set; }
        public string ClientBillName { get; set; } = string.Empty;
        public int TotalWindowCount { get; set; }
        public string WOShippingZone { get; set; } = string.Empty;
        public bool IsDealerTaxExempt { get; set; }
        public bool IsCustomerTaxExempt { get; set; }
        public bool HaveBOM { get; set; }
        // Written on 104's packing slips (Paperwork): the order's group and shipment, what it shipped, its addresses,
        // purchase orders, prices and the quote's header and line item data, as the shipping queries read them.
        public Guid WorkOrderGroupID { get; set; }
        public int ShipmentNumber { get; set; }
        public double QuantityShipped { get; set; }
        public double WorkOrderLoadedQty { get; set; }
        public string ContainerCode { get; set; } = string.Empty;
        public string Comment { get; set; } = string.Empty;
        public string QuoteHeader { get; set; } = string.Empty;
        public DateTime OrderDate { get; set; }
        public string JobName { get; set; }
        public string Room { get; set; }
        public string Description { get; set; }
        public string Warehouse { get; set; }
        public string TrackingNumber { get; set; }
        public string WOShippingMethod { get; set; }
        public string ShippingMethod { get; set; }
        public string ClientIntegrationID { get; set; }
        public string ContactInformation { get; set; } = string.Empty;
        public string ExtraDataXML { get; set; } = string.Empty;
        public bool LineItemImage { get; set; }
        public bool LineItemMasterImage { get; set; }
        /// <summary>
        /// The decimal prices start at 0 until loaded.
        /// </summary>
        public decimal CustomerPrice { get; set; }
        public decimal CustomerExtendedPrice { get; set; }
        public decimal TotalDealerExtended { get; set; }
        public string PONumbers { get; set; }
        public string POVendor { get; set; }
        public string POExpectedDate { get; set; }
        public string LastReceivedDate { get; set; }
        public string ActualReceivedDate { get; set; }
        public string BillAddress1 { get; set; }
        public string BillAddress2 { get; set; }
        public string BillAddress3 { get; set; }
        public string BillCity { get; set; }
        public string BillZip { get; set; }
        public string BillPhone { get; set; }
        public string BillFax { get; set; }
        public string ShipAddress2 { get; set; }
        public string ShipAddress3 { get; set; }
        public string ShipCity { get; set; }
        public string ShipZip { get; set; }
        public string ShipPhone { get; set; }
        public string ShipFax { get; set; }
        public string ShippingAddress1 { get; set; }
        public string ShippingAddress2 { get; set; }
        public string ShippingAddress3 { get; set; }
        public string ShippingZip { get; set; }
        public string ShippingPhone { get; set; }
        public string ShippingFax { get; set; }
        /// <summary>
        /// This attribute keeps BOM out of the reflected XML, while CloneMe still gives the clone
        /// its own copy of it.
        /// </summary>
        [Serialization(false)]
        public BOMItemList BOM { get; set; }
        /// <summary>
        /// This attribute keeps MultiLevelBom out of the reflected XML, so an order loaded from XML
        /// has it null.
        /// </summary>
        [Serialization(false)]
        public MultilevelBom MultiLevelBom { get; set; }

        /// <summary>
        /// Copies the order with its own BOM list; the multilevel BOM is shared.
        /// </summary>
        public WorkOrder CloneMe()
        {
            // MemberwiseClone copies every field, so reference-typed members such as Assemblies
            // stay shared with the original. The next line replaces only BOM.
            WorkOrder oClone = (WorkOrder)this.MemberwiseClone();
            // If the original has no BOM, the clone's BOM stays null instead of throwing.
            oClone.BOM = this.BOM == null ? null : this.BOM.CloneMe();
            return oClone;
        }

        public void LoadSerialization(string sXml)
        {
            // The properties come from the runtime type, so a subclass's added properties are
            // loaded as well.
            base.LoadSerialization(sXml, this.GetType(), this, this.GetType().GetProperties());
        }

        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            // This writes one workorder element and leaves the writer open, so the caller can
            // write several orders into one document and must flush and close the writer itself.
            oXmlTextWriter.WriteStartElement("workorder");
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, this.GetType().GetProperties());
            oXmlTextWriter.WriteEndElement();
        }

        #region Sorts

        /// <summary>
        /// Orders work orders by one key; the Desc classes reverse it.
        /// </summary>
        public abstract class clsSortBase : IComparer
        {
            /// <summary>
            /// Only the Desc subclasses' constructors set this. Ascending classes keep the default
            /// false.
            /// </summary>
            protected bool Descending;
            /// <summary>
            /// Each subclass returns a single value per order. Null is allowed and is handled by
            /// the comparison below.
            /// </summary>
            protected abstract object Key(WorkOrder order);

            public int Compare(object x, object y)
            {
                // Comparer.Default puts a null key before any non-null key and compares strings by
                // the current culture, ignoring no case. Both keys must be comparable with each
                // other, or it throws.
                int iResult = Comparer.Default.Compare(Key((WorkOrder)x), Key((WorkOrder)y));
                // Negating swaps the order. For item numbers 3 and 5, the ascending result is
                // negative and the Desc result is positive.
                return Descending ? -iResult : iResult;
            }
        }

        /// <summary>By the value of the first BOM item whose name is in BomName.</summary>
        public class clsSortByBomItem : clsSortBase
        {
            /// <summary>
            /// The caller fills this list with names before sorting; with the list left empty,
            /// every order gets a null key.
            /// </summary>
            public ArrayList BomName = new ArrayList();
            protected override object Key(WorkOrder o)
            {
                // Names are matched in BOM order, not in BomName order: the first BOM item whose
                // name is in the list gives the key, even if a name listed earlier comes later in
                // the BOM.
                foreach (BOMItem item in o.BOM)
                    if (BomName.Contains(item.BOMName))
                        return item.BOMValue;
                // An order with no matching BOM item gets a null key, so it sorts first ascending
                // and last descending.
                return null;
            }
        }
        public class clsSortByBomItemDesc : clsSortByBomItem { public clsSortByBomItemDesc() { Descending = true; } }

        /// <summary>By the value of the first multilevel BOM instruction whose name is in Arguments.</summary>
        public class clsSortByMultilevelBomInstruction : clsSortBase
        {
            /// <summary>
            /// The caller fills this list with instruction names; the first instruction in the
            /// multilevel BOM whose name is in it gives the key.
            /// </summary>
            public ArrayList Arguments = new ArrayList();
            protected override object Key(WorkOrder o)
            {
                // An order with no multilevel BOM gets a null key, the same as one with no
                // matching instruction.
                if (o.MultiLevelBom != null)
                    foreach (MultilevelBomInstruction instruction in o.MultiLevelBom.Instructions)
                        if (Arguments.Contains(instruction.Name))
                            return instruction.Value;
                return null;
            }
        }
        public class clsSortByMultilevelBomInstructionDesc : clsSortByMultilevelBomInstruction { public clsSortByMultilevelBomInstructionDesc() { Descending = true; } }

        /// <summary>
        /// Names compare as culture-aware text, so "Ab" and "ab" are neither equal nor ordered by
        /// character code.
        /// </summary>
        public class clsSortByBillName : clsSortBase { protected override object Key(WorkOrder o) { return o.BillName; } }
        public class clsSortByBillNameDesc : clsSortByBillName { public clsSortByBillNameDesc() { Descending = true; } }
        public class clsSortByBillState : clsSortBase { protected override object Key(WorkOrder o) { return o.BillState; } }
        public class clsSortByBillStateDesc : clsSortByBillState { public clsSortByBillStateDesc() { Descending = true; } }
        public class clsSortByShipName : clsSortBase { protected override object Key(WorkOrder o) { return o.ShipName; } }
        public class clsSortByShipNameDesc : clsSortByShipName { public clsSortByShipNameDesc() { Descending = true; } }
        public class clsSortByShipState : clsSortBase { protected override object Key(WorkOrder o) { return o.ShipState; } }
        public class clsSortByShipStateDesc : clsSortByShipState { public clsSortByShipStateDesc() { Descending = true; } }
        public class clsSortByMultilevelBomName : clsSortBase { protected override object Key(WorkOrder o) { return o.MultiLevelBom.Name; } }
        public class clsSortByMultilevelBomNameDesc : clsSortByMultilevelBomName { public clsSortByMultilevelBomNameDesc() { Descending = true; } }
        public class clsSortByMultilevelBomType : clsSortBase { protected override object Key(WorkOrder o) { return o.MultiLevelBom.BomAssemblyType; } }
        public class clsSortByMultilevelBomTypeDesc : clsSortByMultilevelBomType { public clsSortByMultilevelBomTypeDesc() { Descending = true; } }
        public class clsSortBySelected : clsSortBase { protected override object Key(WorkOrder o) { return o.Checked; } }
        public class clsSortBySelectedDesc : clsSortBySelected { public clsSortBySelectedDesc() { Descending = true; } }
        public class clsSortByCategory : clsSortBase { protected override object Key(WorkOrder o) { return o.Category; } }
        public class clsSortByCategoryDesc : clsSortByCategory { public clsSortByCategoryDesc() { Descending = true; } }
        /// <summary>
        /// ItemNumber is boxed as an int, so the values compare as numbers, not as text.
        /// </summary>
        public class clsSortByItemNumber : clsSortBase { protected override object Key(WorkOrder o) { return o.ItemNumber; } }
        public class clsSortByItemNumberDesc : clsSortByItemNumber { public clsSortByItemNumberDesc() { Descending = true; } }
        public class clsSortByManufactureLeadtime : clsSortBase { protected override object Key(WorkOrder o) { return o.ManufacturerLeadtime; } }
        public class clsSortByManufactureLeadtimeDesc : clsSortByManufactureLeadtime { public clsSortByManufactureLeadtimeDesc() { Descending = true; } }
        public class clsSortByOrderByDate : clsSortBase { protected override object Key(WorkOrder o) { return o.OrderByDate; } }
        public class clsSortByOrderByDateDesc : clsSortByOrderByDate { public clsSortByOrderByDateDesc() { Descending = true; } }
        public class clsSortByPurchaseLeadtime : clsSortBase { protected override object Key(WorkOrder o) { return o.ProcurementLeadtime; } }
        public class clsSortByPurchaseLeadtimeDesc : clsSortByPurchaseLeadtime { public clsSortByPurchaseLeadtimeDesc() { Descending = true; } }
        public class clsSortByPurchaseStatus : clsSortBase { protected override object Key(WorkOrder o) { return o.CurrentPurchaseStatus; } }
        public class clsSortByPurchaseStatusDesc : clsSortByPurchaseStatus { public clsSortByPurchaseStatusDesc() { Descending = true; } }
        public class clsSortByQuoteNumber : clsSortBase { protected override object Key(WorkOrder o) { return o.QuoteNumber; } }
        public class clsSortByQuoteNumberDesc : clsSortByQuoteNumber { public clsSortByQuoteNumberDesc() { Descending = true; } }
        public class clsSortByRequestDate : clsSortBase { protected override object Key(WorkOrder o) { return o.RequestDate; } }
        public class clsSortByRequestDateDesc : clsSortByRequestDate { public clsSortByRequestDateDesc() { Descending = true; } }
        public class clsSortBySalesOrderNumber : clsSortBase { protected override object Key(WorkOrder o) { return o.SalesOrderNumber; } }
        public class clsSortBySalesOrderNumberDesc : clsSortBySalesOrderNumber { public clsSortBySalesOrderNumberDesc() { Descending = true; } }
        /// <summary>
        /// The key is a tuple, so orders compare by SalesOrderNumber first and fall back to
        /// LineNumber only when those are equal. This class has no Desc variant.
        /// </summary>
        public class clsSortBySalesOrderNumberThenLineNumber : clsSortBase { protected override object Key(WorkOrder o) { return Tuple.Create(o.SalesOrderNumber, o.LineNumber); } }
        public class clsSortByScheduledStatus : clsSortBase { protected override object Key(WorkOrder o) { return o.CurrentScheduledStatus; } }
        public class clsSortByScheduledStatusDesc : clsSortByScheduledStatus { public clsSortByScheduledStatusDesc() { Descending = true; } }
        public class clsSortByShipDate : clsSortBase { protected override object Key(WorkOrder o) { return o.ShipDate; } }
        public class clsSortByShipDateDesc : clsSortByShipDate { public clsSortByShipDateDesc() { Descending = true; } }
        public class clsSortByPlanShipDate : clsSortBase { protected override object Key(WorkOrder o) { return o.PlanShipDate; } }
        public class clsSortByPlanShipDateDesc : clsSortByPlanShipDate { public clsSortByPlanShipDateDesc() { Descending = true; } }
        public class clsSortByShippingBranch : clsSortBase { protected override object Key(WorkOrder o) { return o.ShippingBranch; } }
        public class clsSortByShippingBranchDesc : clsSortByShippingBranch { public clsSortByShippingBranchDesc() { Descending = true; } }
        public class clsSortByStartByDate : clsSortBase { protected override object Key(WorkOrder o) { return o.StartByDate; } }
        public class clsSortByStartByDateDesc : clsSortByStartByDate { public clsSortByStartByDateDesc() { Descending = true; } }
        public class clsSortByWorkOrderNumber : clsSortBase { protected override object Key(WorkOrder o) { return o.WorkOrderNumber; } }
        public class clsSortByWorkOrderNumberDesc : clsSortByWorkOrderNumber { public clsSortByWorkOrderNumberDesc() { Descending = true; } }
        public class clsSortByShippingName : clsSortBase { protected override object Key(WorkOrder o) { return o.ShippingName; } }
        public class clsSortByShippingNameDesc : clsSortByShippingName { public clsSortByShippingNameDesc() { Descending = true; } }
        public class clsSortByShippingZone : clsSortBase { protected override object Key(WorkOrder o) { return o.ShippingZone; } }
        public class clsSortByShippingZoneDesc : clsSortByShippingZone { public clsSortByShippingZoneDesc() { Descending = true; } }
        public class clsSortByShippingIntegrationID : clsSortBase { protected override object Key(WorkOrder o) { return o.ShippingIntegrationID; } }
        public class clsSortByShippingIntegrationIDDesc : clsSortByShippingIntegrationID { public clsSortByShippingIntegrationIDDesc() { Descending = true; } }
        public class clsSortByShippingState : clsSortBase { protected override object Key(WorkOrder o) { return o.ShippingState; } }
        public class clsSortByShippingStateDesc : clsSortByShippingState { public clsSortByShippingStateDesc() { Descending = true; } }
        /// <summary>
        /// LineNumber is text such as "1-2", so "1-10" sorts before "1-2" because the characters
        /// are compared one by one.
        /// </summary>
        public class clsSortByLineNumber : clsSortBase { protected override object Key(WorkOrder o) { return o.LineNumber; } }
        public class clsSortByLineNumberDesc : clsSortByLineNumber { public clsSortByLineNumberDesc() { Descending = true; } }
        /// <summary>
        /// The enum key compares by its underlying value.
        /// </summary>
        public class clsSortByConfiguratorType : clsSortBase { protected override object Key(WorkOrder o) { return o.ConfiguratorType; } }
        public class clsSortByConfiguratorTypeDesc : clsSortByConfiguratorType { public clsSortByConfiguratorTypeDesc() { Descending = true; } }
        public class clsSortByRunName : clsSortBase { protected override object Key(WorkOrder o) { return o.RunName; } }
        public class clsSortByRunNameDesc : clsSortByRunName { public clsSortByRunNameDesc() { Descending = true; } }
        /// <summary>
        /// PKVersion compares as an int.
        /// </summary>
        public class clsSortByPKVersion : clsSortBase { protected override object Key(WorkOrder o) { return o.PKVersion; } }
        public class clsSortByPKVersionDesc : clsSortByPKVersion { public clsSortByPKVersionDesc() { Descending = true; } }
        public class clsSortByDropNumber : clsSortBase { protected override object Key(WorkOrder o) { return o.DropNumber; } }
        public class clsSortByDropNumberDesc : clsSortByDropNumber { public clsSortByDropNumberDesc() { Descending = true; } }
        // The ascending sorts 104's packing slips order a list by (WorkOrderList.AddSortColumn).
        public static readonly IComparer SortByDropNumber = new clsSortByDropNumber();
        public static readonly IComparer SortByQuoteNumber = new clsSortByQuoteNumber();
        public static readonly IComparer SortByLineNumber = new clsSortByLineNumber();
        public static readonly IComparer SortByWorkOrderNumber = new clsSortByWorkOrderNumber();
        public static readonly IComparer SortByShippingIntegrationID = new clsSortByShippingIntegrationID();

        #endregion Sorts
    }
}
