/*
 * Turns an internal requisition's parts into a manufacturing quote, sends an existing requisition
 * quote back to manufacturing, and builds an XML document describing an item master.
 * CreateNewQuoteForInternalRequisition builds a quote with one line master and one line item per
 * part and saves the header and masters remotely. It then uses a single FENMERO connection to save
 * each BOM, link the requisition part, post an inventory transaction, generate work orders and
 * mark the quote Ordered. ResendInternalRequisitionQuoteToManufacturing holds an exclusive lock on
 * the quote while it rewrites BOMs and the ship date, and it releases the lock in a finally block.
 * Both flows use GetQtyForIntReqItem for quantities and ReplaceLineItemID to stamp line item IDs
 * into BOM XML. GetItemMasterLabelXml opens the ItemMaster element and hands its one XmlWriter to
 * the location, sub-location and vendor writers, which nest their elements inside it before it is
 * closed.
 */
#region using

using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO.Compression;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.SchedulerNET;
using System.Threading.Tasks;

#endregion

namespace ZALDETIA.InventoryManager.CommonLibrary
{
    /// <summary>
    /// Contains some business logic for the inventory manager.  Converting more of the business logic into this class is ongoing.
    /// </summary>
    public class InventoryBusinessLogic
    {
        /// <summary>
        /// Turns an internal requisition into a quote so that it can go through manufacturing just like a regular quote.
        /// </summary>
        /// <param name="oAppObject">The application object.</param>
        /// <param name="oArrayList">The list of parts generated for the internal requisition.</param>
        /// <param name="IRNumber">Number used to identify the internal requisition.</param>
        /// <param name="dtPlanCompletionDate">Date that all quote lines should be expected to ship out by.  Passed in case the DB is having problems.  We want all the generated lines to match.</param>
        /// <param name="branchID">Inventory branch for the internal requisition.</param>
        /// <param name="internalRequisitionID">DB ID for the internal requisition.</param>
        /// <returns>The quote ID for the generated quote.</returns>
        public static Guid CreateNewQuoteForInternalRequisition(BaseDataAccess oDataAccess, clsApplicationObject oAppObject, List<InventoryItem> oArrayList, string IRNumber, DateTime dtPlanCompletionDate, int branchID, int internalRequisitionID)
        {
            // This should be cached on the users computer, so no harm in wasting some time fetching new info
            string strClient = oDataAccess.SchedulerConfiguration.ClientID.ToString();
            // The configurator IDs are kept as strings and turned back into Guids with new Guid
            // for every line. Each must therefore be in GUID format, or the constructor throws
            // FormatException partway through the loop, after the quote header has been saved.
            string strConfigID = oDataAccess.SchedulerConfiguration.ConfiguratorID.ToString();
            string strConfigVer = oDataAccess.SchedulerConfiguration.ConfiguratorVersion.ToString();
            int nPKVersion = oDataAccess.SchedulerConfiguration.PKVersion;

            // The quote gets a fresh ID here, and every later remote and FENMERO call keys on it.
            clsQuotation q = new clsQuotation();
            q.QuotationID = Guid.NewGuid();
            // Formatting as a short date and parsing it back drops the time of day, so a call at
            // 14:35 stores today at 00:00. ExpirationDate below is tomorrow at 00:00.
            q.CreationDate = DateTime.Parse(DateTime.Now.ToShortDateString());
            q.OrderDate = DateTime.Parse(DateTime.Now.ToShortDateString());
            q.ExpirationDate = DateTime.Parse(DateTime.Now.AddDays(1).ToShortDateString());
            q.DateRequested = DateTime.Parse(DateTime.Now.ToShortDateString());

            clsQuoteHeader qh = new clsQuoteHeader();
            // The header XML starts empty; nothing in this method fills it.
            qh.QuoteHeaderXML = "";

            PersonalInfoTag piTag = new PersonalInfoTag();
            // The personal info tag records the current user and machine from the application
            // object.
            piTag.gUserID = oAppObject.User.UserID;
            piTag.gMachineID = oAppObject.User.MachineID;
            q.PIT = piTag;

            q.QuotationName = "InternalReq";
            q.QuoteHeader = qh;
            // The requisition number is stored as both the user quote number and the dealer PO
            // number.
            q.UserQuoteNumber = IRNumber;
            q.DealerPONumber = IRNumber;
            q.Status = QuoteStatus.Pending;
            q.ClientID = new Guid(strClient);
            // ExtraFields gets an empty list rather than being left unset.
            System.Collections.ArrayList arr = new System.Collections.ArrayList();
            q.ExtraFields = arr;
            q.ProjectName = "InternalRequisition";

            // The remote data access object is created on first use, because AddQuote and
            // AddSmartLineItemMaster below call through it.
            if (oAppObject.RemoteDataAccessSQL == null)
            {
                oAppObject.CreateRemoteDataAccessSQL(true);
            }

            // The plan completion date is passed to SafeSubtractDate with the ship date buffer
            // days negated. A DateTime.MinValue result is treated as no usable date, and the quote
            // and line ship dates are then left unset.
            DateTime planCompletionDate = oDataAccess.SafeSubtractDate(dtPlanCompletionDate, -1 * oDataAccess.SchedulerConfiguration.ShipDateBufferDays);
            if (planCompletionDate != DateTime.MinValue) {
                q.ShipDate = planCompletionDate;
            }

            // Every quantity is checked before anything is written, so a list with a zero or
            // negative quantity returns Guid.Empty without saving a partial quote.
            if (oArrayList.Any(i => GetQtyForIntReqItem(i) <= 0)) {
                return Guid.Empty;
            }

            // The quote header is saved before any line master, because AddSmartLineItemMaster
            // refers to q.QuotationID.
            oAppObject.RemoteDataAccessSQL.AddQuote(q);

            // x numbers the line masters. Because every quantity was already checked as positive,
            // x always equals the list index plus one.
            int x = 1;
            // One FENMERO connection is opened for every BOM, link, inventory and status write in
            // this flow. It is disposed when the block ends, including when a call throws partway
            // through the list.
            using (SqlConnection fenmeroConn = oDataAccess.GetFENMEROConn()) {
                for (int a = 0; a < oArrayList.Count; a++) {
                    InventoryItem item = oArrayList[a];

                    // The quantity is recomputed with the same conversion used by the check above,
                    // so each value here is positive.
                    double qty = GetQtyForIntReqItem(item);

                    clsLineItemMaster l = new clsLineItemMaster();
                    // Line masters are numbered in steps of 100: the first part is 100, the second
                    // 200, the third 300.
                    l.Number = x * 100;
                    // The item's multilevel BOM serves as the unit configuration, and it is
                    // rewritten below with the new line item ID.
                    l.UnitConfiguration = item.MultilevelBOM;
                    l.Description = item.Description;
                    l.LineItemMasterID = Guid.NewGuid();
                    l.LineItemMasterName = item.Code;
                    // Quantities are narrowed to float for the quote objects, while the inventory
                    // adjustment below uses the double value.
                    l.Quantity = (float)qty;
                    l.ConfiguratorID = new Guid(strConfigID);
                    l.ConfiguratorVersion = new Guid(strConfigVer);
                    l.ProductKnowledgeVer = nPKVersion;

                    clsLineItem li = new clsLineItem();
                    // Each line item is created as a task configurator line.
                    li.ConfiguratorType = ConfiguratorTypes.Task;
                    li.Description = item.Description;
                    li.LineItemID = Guid.NewGuid();
                    li.LineItemQuantity = (float)qty;
                    li.Quantity = (float)qty;
                    li.ProductCode = item.Code;
                    // Each line master holds exactly one line item, always numbered 1.
                    li.Number = 1;
                    // The BOM's root entry is stamped with this line item's new ID so it matches
                    // the row saved by SaveLineItemBom.
                    li.BOMXML = ReplaceLineItemID(item.MultilevelBOM, li.LineItemID);
                    if (planCompletionDate != DateTime.MinValue) {
                        li.ShipDate = planCompletionDate;
                    }
                    // The unit configuration is rewritten only when it is non-empty, unlike BOMXML
                    // above, which is rewritten unconditionally.
                    if (l.UnitConfiguration != null && l.UnitConfiguration.Length > 0) {
                        l.UnitConfiguration = ReplaceLineItemID(l.UnitConfiguration, li.LineItemID);
                    }
                    l.AddLineItem(li);


                    // The line master is saved remotely before its BOM and requisition link are
                    // written on the FENMERO connection. The later calls use IDs created just above.
                    oAppObject.RemoteDataAccessSQL.AddSmartLineItemMaster(q.QuotationID, l);
                    // The master is also added to the in-memory quote, so q carries all of its
                    // masters when it is passed to GenerateWorkOrderNumbersForQuote after the
                    // loop.
                    q.AddLineItemMaster(l);

                    // The rewritten BOM is saved under the line item ID, on the shared connection.
                    oDataAccess.SaveLineItemBom(li.LineItemID, li.BOMXML, fenmeroConn);

                    x++;

                    // The requisition part is linked to its new line item and line master, so the
                    // resend flow can later find the line item by item ID.
                    oDataAccess.UpdateInternalRequisitionPartLineItemID(IRNumber, item, li.LineItemID, l.LineItemMasterID, fenmeroConn);

                    // compute bin changes
                    double onHandAdjustment = 0;
                    double committedAdjustment = 0;
                    double onOrderAdjustment = 0;
                    double wipAdjustment = 0;
                    double scrapAdjustment = 0;
                    double availableAdjustment = qty;
                    double reorderPointAdjustment = 0; // this is a controlled value, we don't want the database to change it

                    // The inventory transaction is tied to the item, the branch, the new line item
                    // and master, the user and the requisition ID. It is posted as a
                    // production-order document from the internal requisition source.
                    oDataAccess.UpdateItemLocationAndInventoryTransaction(item.ItemID, branchID,
                        onHandAdjustment, committedAdjustment, onOrderAdjustment, wipAdjustment, scrapAdjustment, availableAdjustment, reorderPointAdjustment,
                        "Ordering internal requisition", null, null, null, null,
                        li.LineItemID, l.LineItemMasterID, null, null, null,
                        oAppObject.User.UserID, null,
                        InventoryTransactionDocType.ProductionOrder, TransactionSources.InternalRequisition,
                        fenmeroConn, null, null, internalRequisitionID);
                }
                // Work orders are generated only after every line is saved. The quote is then
                // marked Ordered and its printed flag is cleared.
                oDataAccess.GenerateWorkOrderNumbersForQuote(q, fenmeroConn);
                oDataAccess.UpdateQuoteStatus(q.QuotationID, QuoteStatus.Ordered, fenmeroConn);
                oDataAccess.UpdateQuoteHasBeenPrinted(q.QuotationID, false, fenmeroConn);
            }

            // On success the new quote ID is returned. Guid.Empty is returned only when the
            // quantity check fails.
            return q.QuotationID;
        }

        /// <summary>
        /// If the quote is still sitting in manufacturing, update it with the new information in the internal requisition
        /// </summary>
        public static bool ResendInternalRequisitionQuoteToManufacturing(BaseDataAccess oDataAccess, clsApplicationObject oAppObject, List<InventoryItem> oArrayList, DateTime newPlanCompletionDate, int branchID, int internalRequisitionID, Guid quoteID, bool updateBom) {
            // The remote data access object is created on demand, as in the create flow, because
            // the lock, the error clear and the unlock all go through it.
            if (oAppObject.RemoteDataAccessSQL == null) {
                oAppObject.CreateRemoteDataAccessSQL(true);
            }
            // If the exclusive lock cannot be taken, the method returns false at once. No unlock
            // is attempted, because the try block has not been entered.
            if (!oAppObject.RemoteDataAccessSQL.LockQuoteExclusive(quoteID, Guid.Empty)) {
                return false;
            }
            // The finally block releases the lock on every path out of the try block, including
            // the early false return and any exception.
            try {
                using (SqlConnection fenmeroConn = oDataAccess.GetFENMEROConn()) {
                    // If the quote is locked for any reason, bail out.
                    if (oDataAccess.GetQuoteStatus(quoteID, fenmeroConn) != QuoteStatus.Created) {
                        // Only a quote still in Created status is changed. Any other status leaves
                        // the BOMs, the ship date and the quote status untouched.
                        return false;
                    }

                    // The lookup maps each requisition item ID to the Guid that is then used as
                    // that item's line item ID when its BOM is saved.
                    Dictionary<int, Guid> lineMasterIDsByItemID = oDataAccess.GetIntReqItemMasterIDsWithLineItemIDs(quoteID, fenmeroConn);

                    for (int a = 0; a < oArrayList.Count; a++) {
                        InventoryItem item = oArrayList[a];
                        Guid lineItemID = Guid.Empty;
                        // Items with no line item on this quote, or with a converted quantity of
                        // zero or less, are skipped without failing the call. Item quantities
                        // themselves are never updated here.
                        if (!lineMasterIDsByItemID.TryGetValue(item.ItemID, out lineItemID) || GetQtyForIntReqItem(item) <= 0) {
                            continue;
                        }

                        if (updateBom) {
                            // When updateBom is false, the loop does nothing, and only the ship
                            // date and status are refreshed.
                            oDataAccess.SaveLineItemBom(lineItemID, ReplaceLineItemID(item.MultilevelBOM, lineItemID), fenmeroConn);
                        }
                    }

                    // The new ship date uses the same buffer calculation as creation. A
                    // DateTime.MinValue result leaves the existing ship dates as they are.
                    DateTime newShipDate = oDataAccess.SafeSubtractDate(newPlanCompletionDate, -1 * oDataAccess.SchedulerConfiguration.ShipDateBufferDays);
                    if (newShipDate != DateTime.MinValue) {
                        oDataAccess.UpdateShipDateForQuoteAndAllLines(quoteID, newShipDate, fenmeroConn);
                    }

                    // Any stored quote error is cleared before the status goes back to Ordered.
                    oAppObject.RemoteDataAccessSQL.ClearQuoteError(quoteID);
                    oDataAccess.UpdateQuoteStatus(quoteID, QuoteStatus.Ordered, fenmeroConn);
                }
            } finally {
                // The lock is released with the same Guid.Empty argument that was used to take it.
                oAppObject.RemoteDataAccessSQL.UnlockQuote(quoteID, Guid.Empty);
            }

            // True is returned only when the lock was taken, the quote was in Created status and
            // every update completed.
            return true;
        }

        /// <summary>
        /// Converts an item's ordered quantity with the first unit-of-measure value its collection
        /// yields, then rounds up. For example, an ordered quantity of 2.5 with a factor of 3 gives
        /// 7.5, which becomes 8. With no units of measure the quantity is returned unrounded, so
        /// 2.5 stays 2.5.
        /// </summary>
        private static double GetQtyForIntReqItem(InventoryItem item) {
            double qty = item.OrderedQuantity;
            if (item.UnitsOfMeasure.Any()) {
                double uom = item.UnitsOfMeasure.Values.First();
                qty *= uom;
                // Rounding up applies only after a unit conversion, so a converted fraction always
                // becomes a whole count.
                qty = Math.Ceiling(qty);
            }
            return qty;
        }

        /// <summary>
        ///  Replace the lineItem ID in the root element of a configuration table
        /// </summary>
        private static string ReplaceLineItemID(string multiLevelBOM, Guid lineItemID)
        {
            // Quick little function to replace the old line item ID with the newly 
            // generated line item ID
            XmlDocument bomDoc = new XmlDocument();
            // LoadXml throws XmlException if the BOM is not well-formed XML, and nothing is caught
            // here.
            bomDoc.LoadXml(multiLevelBOM);

            // Only a LineItemBOMs element that is a direct child of the root element is looked up.
            XmlNode lineItemBoms = bomDoc.DocumentElement.SelectSingleNode("LineItemBOMs");
            if (lineItemBoms != null)
            {
                XmlNode lineItemBom = lineItemBoms.FirstChild;
                if (lineItemBom != null)
                {
                    // The first attribute of that first child takes the new ID, whatever the
                    // attribute's name.
                    lineItemBom.Attributes.Item(0).Value = lineItemID.ToString();
                }
            }

            // The XML is re-serialized even when no LineItemBOMs element or child exists, in which
            // case its content is unchanged.
            return bomDoc.OuterXml;

        }
        /// <summary>
        /// Builds an ItemMaster XML string from the item's fields, followed by its locations (each
        /// with its matching sub-locations) and its vendor parts. Several element names differ from
        /// the property names, for example Purchased from Purchase, LeadTime from PurchaseLeadTime
        /// and MinReorderPoint from QtyBelowReorderPoint, so readers must use the element names.
        /// </summary>
        public static string GetItemMasterLabelXml(InventoryItem itemMaster, List<SubLocationForItem> sublocations)
        {
            var itemMasterXml = new StringBuilder();
            // The writer appends to the StringBuilder, and the helper supplies the writer
            // settings.
            using (XmlWriter xmlWriter = XmlWriter.Create(itemMasterXml, XmlSettingHelper.GetSettings()))
            {
                xmlWriter.WriteStartElement("ItemMaster");

                xmlWriter.WriteStartElement("Group");
                xmlWriter.WriteString(itemMaster.GroupName);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ItemID");
                xmlWriter.WriteString(itemMaster.ItemID.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Code");
                xmlWriter.WriteString(itemMaster.Code);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Category");
                xmlWriter.WriteString(itemMaster.Category);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Description");
                xmlWriter.WriteString(itemMaster.Description);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("PurchaseDescription1");
                xmlWriter.WriteString(itemMaster.PurchaseDescription1);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("PurchaseDescription2");
                xmlWriter.WriteString(itemMaster.PurchaseDescription2);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ItemMasterDescription");
                xmlWriter.WriteString(itemMaster.ItemMasterDescription);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ItemType");
                xmlWriter.WriteString(itemMaster.ItemType.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Location");
                xmlWriter.WriteString(itemMaster.BinLocation);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Cost");
                // Numbers, booleans and enums are written with ToString, so decimal separators and
                // date formats follow the current culture.
                xmlWriter.WriteString(itemMaster.Cost.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("CostMethod");
                xmlWriter.WriteString(itemMaster.CostMethod.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Resell");
                xmlWriter.WriteString(itemMaster.Resell.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ResellPrice");
                xmlWriter.WriteString(itemMaster.ResellPrice.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ResellLeadTime");
                xmlWriter.WriteString(itemMaster.ResellLeadTime.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("AllowDecimal");
                xmlWriter.WriteString(itemMaster.AllowDecimalInResellQty.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Manufactured");
                xmlWriter.WriteString(itemMaster.Manufactured.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Purchased");
                xmlWriter.WriteString(itemMaster.Purchase.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("SpecialOrder");
                xmlWriter.WriteString(itemMaster.SpecialOrder.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("InventoryMethod");
                xmlWriter.WriteString(itemMaster.InventoryMethod.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Perpetual");
                xmlWriter.WriteString(itemMaster.Perpetual.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("HasOwner");
                xmlWriter.WriteString(itemMaster.HasOwner.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Owner");
                xmlWriter.WriteString(itemMaster.OwnerName);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("MultilevelBOM");
                xmlWriter.WriteString(itemMaster.MultilevelBOM);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("LeadTime");
                xmlWriter.WriteString(itemMaster.PurchaseLeadTime.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("UnitOfStock");
                xmlWriter.WriteString(itemMaster.UnitOfStock);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("WasteFactor");
                xmlWriter.WriteString(itemMaster.WasteFactor.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Weight");
                xmlWriter.WriteString(itemMaster.Weight.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ExtraField1");
                xmlWriter.WriteString(itemMaster.ExtraField1);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ExtraField2");
                xmlWriter.WriteString(itemMaster.ExtraField2);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Planner");
                xmlWriter.WriteString(itemMaster.Planner);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("MinReorderPoint");
                xmlWriter.WriteString(itemMaster.QtyBelowReorderPoint.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("UnitOfResell");
                xmlWriter.WriteString(itemMaster.UnitOfResell);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ResellConversionFactor");
                xmlWriter.WriteString(itemMaster.RUOMConversionFactor.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("UnitOfPurchase");
                xmlWriter.WriteString(itemMaster.UnitOfPurchase);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("PurchaseConversionFactor");
                xmlWriter.WriteString(itemMaster.PUOMConversionFactor.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Length");
                xmlWriter.WriteString(itemMaster.Length.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Volume");
                xmlWriter.WriteString(itemMaster.Volume.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Class");
                xmlWriter.WriteString(itemMaster.Class);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Taxable");
                xmlWriter.WriteString(itemMaster.Taxable.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("SuggestedOrderDate");
                // SuggestedOrderDate is always written, with empty text when it holds
                // DateTime.MinValue. The optional elements below are omitted entirely instead.
                if (itemMaster.SuggestedOrderDate == DateTime.MinValue)
                {
                    xmlWriter.WriteString("");
                }
                else
                {
                    xmlWriter.WriteString(itemMaster.SuggestedOrderDate.ToShortDateString());
                }
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("LotStockDepletionType");
                xmlWriter.WriteString(itemMaster.LotStockDepletionType.ToString());
                xmlWriter.WriteEndElement();

                // ObsoleteDate and CostingCutoffDate are written only when they differ from
                // DateTime.MinValue. They use the full ToString form, which includes the time,
                // unlike SuggestedOrderDate.
                if (itemMaster.ObsoleteDate != DateTime.MinValue)
                {
                    xmlWriter.WriteStartElement("ObsoleteDate");
                    xmlWriter.WriteString(itemMaster.ObsoleteDate.ToString());
                    xmlWriter.WriteEndElement();
                }

                // ReplacementItemMasterID is written only when it is greater than zero.
                if (itemMaster.ReplacementItemMasterID > 0)
                {
                    xmlWriter.WriteStartElement("ReplacementItemMasterID");
                    xmlWriter.WriteString(itemMaster.ReplacementItemMasterID.ToString());
                    xmlWriter.WriteEndElement();
                }

                if (itemMaster.CostingCutoffDate != DateTime.MinValue)
                {
                    xmlWriter.WriteStartElement("CostingCutoffDate");
                    xmlWriter.WriteString(itemMaster.CostingCutoffDate.ToString());
                    xmlWriter.WriteEndElement();
                }

                // decimal.MinValue marks an unset temporary cost, and in that case the element is
                // left out.
                if (itemMaster.CostingNoLotTemporaryCost != decimal.MinValue)
                {
                    xmlWriter.WriteStartElement("CostingNoLotTemporaryCost");
                    xmlWriter.WriteString(itemMaster.CostingNoLotTemporaryCost.ToString());
                    xmlWriter.WriteEndElement();
                }

                // Locations and vendors are written last, inside ItemMaster, and they must come
                // before the closing WriteEndElement below.
                WriteItemLocationsXml(itemMaster, sublocations, xmlWriter);
                WriteVendorPartsXml(itemMaster, xmlWriter);
                
                xmlWriter.WriteEndElement(); // ItemMaster
                // The writer is flushed and closed before the StringBuilder is read, so all of the
                // buffered output is in the returned string.
                xmlWriter.Flush();
                xmlWriter.Close();
            }
            return itemMasterXml.ToString();
        }

        /// <summary>
        /// Writes one Vendor element per vendor part, each with its name, part number, description
        /// and cost.
        /// </summary>
        private static void WriteVendorPartsXml(InventoryItem itemMaster, XmlWriter xmlWriter)
        {
            // The Vendors element is written even when the item has no vendor parts, so readers
            // always find it.
            xmlWriter.WriteStartElement("Vendors");
            foreach (var oVendorPart in itemMaster.VendorParts)
            {
                xmlWriter.WriteStartElement("Vendor");
                xmlWriter.WriteStartElement("Name");
                xmlWriter.WriteString(oVendorPart.VendorName);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("PartNumber");
                xmlWriter.WriteString(oVendorPart.VendorPartNumber);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Description");
                xmlWriter.WriteString(oVendorPart.VendorPartDescription);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Cost");
                xmlWriter.WriteString(oVendorPart.Cost.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement();  // vendor element
            }

            xmlWriter.WriteEndElement();  // vendor elements
        }

        /// <summary>
        /// Writes one Location element per item location, with its branch quantities, accounts,
        /// reorder settings and default flag.
        /// </summary>
        private static void WriteItemLocationsXml(InventoryItem itemMaster, List<SubLocationForItem> subLocations, XmlWriter xmlWriter)
        {
            // The Locations element is written even when the item has no locations.
            xmlWriter.WriteStartElement("Locations");
            foreach (var oItemLocation in itemMaster.ItemLocations)
            {
                xmlWriter.WriteStartElement("Location");

                xmlWriter.WriteStartElement("Name");
                xmlWriter.WriteString(oItemLocation.Branch);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("AvailableQuantity");
                xmlWriter.WriteString(oItemLocation.AvailableQuantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("OnHandQuantity");
                xmlWriter.WriteString(oItemLocation.QuantityOnHand.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("CommittedQuantity");
                xmlWriter.WriteString(oItemLocation.CommittedQuantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("WIPQuantity");
                xmlWriter.WriteString(oItemLocation.WIPQuantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("OrderedQuantity");
                xmlWriter.WriteString(oItemLocation.QuantityOnOrdered.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ScrapQuantity");
                xmlWriter.WriteString(oItemLocation.ScrapQuantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ParentBranch");
                xmlWriter.WriteString(oItemLocation.ParentBranch);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("BinLocation");
                xmlWriter.WriteString(oItemLocation.BinLocation);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("GLAcct");
                xmlWriter.WriteString(oItemLocation.GLAccountNumber);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("FixedReorderQuantity");
                xmlWriter.WriteString(oItemLocation.FixedReorderQuantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("UsagePerWeek");
                xmlWriter.WriteString(oItemLocation.UsagePerWeek.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("ReorderPoint");
                xmlWriter.WriteString(oItemLocation.ReorderPoint.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("MinimumReorderPoint");
                xmlWriter.WriteString(oItemLocation.MinimumReorderQuantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("DefaultLocation");
                xmlWriter.WriteString(oItemLocation.DefaultLocation.ToString());
                xmlWriter.WriteEndElement();

                // Sub-locations are matched to this location by comparing their LocationID with
                // the location's BranchID. A location with no matches still gets an empty
                // SubLocations element.
                WriteSubLocationsXml(subLocations.Where(x => x.LocationID == oItemLocation.BranchID), xmlWriter);

                xmlWriter.WriteEndElement(); //end of Location
            }

            xmlWriter.WriteEndElement(); //end of Locations element
        }

        /// <summary>
        /// Writes each given sub-location's ID, name, code, quantity, backflush order, backflush
        /// priority and deleted flag.
        /// </summary>
        private static void WriteSubLocationsXml(IEnumerable<SubLocationForItem> sublocations, XmlWriter xmlWriter)
        {
            xmlWriter.WriteStartElement("SubLocations");
            // Deleted sub-locations are not filtered out; each one is written with its IsDeleted
            // value.
            foreach (var sublocation in sublocations)
            {
                xmlWriter.WriteStartElement("SubLocation");

                xmlWriter.WriteStartElement("ID");
                xmlWriter.WriteString(sublocation.ID.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Name");
                xmlWriter.WriteString(sublocation.Name);
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("Code");
                xmlWriter.WriteString(sublocation.Code);
                xmlWriter.WriteEndElement();
 
              
                xmlWriter.WriteStartElement("Quantity");
                xmlWriter.WriteString(sublocation.Quantity.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("BackflushOrder");
                xmlWriter.WriteString(sublocation.BackflushOrder.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("BackflushPriority");
                xmlWriter.WriteString(sublocation.BackflushPriority.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteStartElement("IsDeleted");
                xmlWriter.WriteString(sublocation.IsDeleted.ToString());
                xmlWriter.WriteEndElement();

                xmlWriter.WriteEndElement(); //end of Location
            }

            xmlWriter.WriteEndElement(); //end of Locations element

        }
    }
}
