/*
 * Writes packing slips for a list of shipments into one XML file. GeneratePackingSlip first loads
 * orders for all shipments into a view, either from the shipments' work order groups or from a
 * given work-order list with filter and status. It then selects each shipment's orders, groups
 * them by ship-to customer, and writes a PackingSlip with a header, customers and work orders.
 * Without a report view, orders are condensed to one per work order group; with one, copies of a
 * line item are merged and the report's columns appended. All helpers write into the single
 * XmlTextWriter that GeneratePackingSlip opens, and several change the WorkOrder and
 * WorkOrderGroup objects they receive.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;

using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.SchedulerNET;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;
using ZALDETIA.Errorhandler;

namespace ZALDETIA.SchedulerNET.ShippingRevised
{
    /// <summary>
    /// This class generates the packing slip
    /// </summary>
    public class Paperwork
    {
        /// <summary>
        /// Data access supplied by the constructor. Every database lookup here goes through it,
        /// including views, orders, branch addresses and quote header values.
        /// </summary>
        BaseDataAccess m_oDataAccess;

        /// <summary>
        /// Report view loaded by the last call that passed a view ID. It stays on the instance
        /// between calls and is replaced, not cleared, by the next such call.
        /// </summary>
        IView oViewReport = null;

        /// <summary>
        /// The instance stays bound to this one data access object for its whole life; nothing here
        /// opens or closes it.
        /// </summary>
        public Paperwork(BaseDataAccess oDataAccess)
        {
            m_oDataAccess = oDataAccess;
        }

        /// <summary>
        /// Generates packing slips
        /// </summary>
        /// <param name="oShipmentList">Shipment list for which packing slips to be generated</param>
        /// <param name="Path">Path of the packing slip xml file</param>
        /// <param name="ViewID">View ID which contains the fields to be added in the packing slip. This is optional. Pass <code>Guid.Empty.ToString</code> if there is no view assigned</param>
        /// <param name="enumPaperWorkLocation">Enumerator listing PaperworkLocation</param>
        public void GeneratePackingSlip(ShipmentList oShipmentList, String Path, String ViewID, PaperWorkLocation enumPaperWorkLocation)
        {
            // Passes no work-order list, filter, status or existing orders, and reaches the full
            // overload with Type 0 through the eight-argument overload. Bottom mode reads the
            // work-order list, so this overload pairs with Top. With Bottom, the null list raises
            // an exception that the full overload's catch shows in an error dialog.
            GeneratePackingSlip(oShipmentList, Path, ViewID, enumPaperWorkLocation, null, null, null, null);
        }

        /// <summary>
        /// Generates packing slips
        /// </summary>
        /// <param name="oShipmentList">Shipment list for which packing slips to be generated</param>
        /// <param name="Path">Path of the packing slip xml file</param>
        /// <param name="ViewID">View ID which contains the fields to be added in the packing slip. This is optional. Pass <code>Guid.Empty.ToString</code> if there is no view assigned</param>
        /// <param name="enumPaperWorkLocation">Enumerator listing PaperworkLocation</param>
        /// <param name="Type">Type which is to be added in the query
        ///    1=Order and WorkOrder
        ///    2=Split Assembly
        /// </param>
        public void GeneratePackingSlip(ShipmentList oShipmentList, String Path, String ViewID, PaperWorkLocation enumPaperWorkLocation, int Type)
        {
            // Same as the four-argument form but forwards Type, which reaches the order query only
            // in Top mode.
            GeneratePackingSlip(oShipmentList, Path, ViewID, enumPaperWorkLocation, null, null, null, null, Type);
        }

        /// <summary>
        /// Overload for callers that supply the work-order list, filter, status and existing orders
        /// that Bottom mode uses; it forwards Type 0 to the full overload.
        /// </summary>
        public void GeneratePackingSlip(ShipmentList oShipmentList, String Path, String ViewID, PaperWorkLocation enumPaperWorkLocation, WorkOrderList oWorkOrderList, FilterList filterList, StatusSearch statusSearch, ArrayList ExistWorkOrders)
        {
            GeneratePackingSlip(oShipmentList, Path, ViewID, enumPaperWorkLocation, oWorkOrderList, filterList, statusSearch, ExistWorkOrders, 0);
        }

        /// <summary>
        /// Generates packing slips
        /// </summary>
        /// <param name="oShipmentList">Shipment list for which packing slips to be generated</param>
        /// <param name="Path">Path of the packing slip xml file</param>
        /// <param name="ViewID">View ID which contains the fields to be added in the packing slip. This is optional. Pass <code>Guid.Empty.ToString</code> if there is no view assigned</param>
        /// <param name="enumPaperWorkLocation">Enumerator listing PaperworkLocation</param>
        /// <param name="Type">Type which is to be added in the query
        ///    1=Order and WorkOrder
        ///    2=Split Assembly
        /// </param>
        public void GeneratePackingSlip(ShipmentList oShipmentList, String Path, String ViewID, PaperWorkLocation enumPaperWorkLocation, WorkOrderList oWorkOrderList, FilterList filterList, StatusSearch statusSearch, ArrayList ExistWorkOrders, int Type)
        {
            // Number of fields in the default packing-slip view before the report's fields are
            // appended. GenerateWorkOrder uses it to find where the report columns begin. It stays
            // 0 when no view ID is given, and that path never reads it.
            int iViewFieldsCount = 0;
            // Declared outside the try so the finally block can flush and close whatever writer
            // was opened, even after an exception.
            XmlTextWriter myXmlTextWriter = null;
            try
            {


                // Every call starts from a fresh default view whose field set depends on the
                // DealerSystem setting. Orders are loaded into this view, not into the report
                // view.
                IView oView = ShippingView.GenerateDefaultViewPackingSlip(m_oDataAccess.SchedulerConfiguration.DealerSystem);


                // The empty-GUID text is the documented marker for no report view. The comparison
                // is plain string equality, so any other text, including another formatting of the
                // same GUID, is treated as a view ID and looked up.
                if (ViewID != Guid.Empty.ToString())
                {
                    // Recorded before AddRange so the count marks a boundary: fields below this
                    // index are the default ones, and fields from it onwards come from the report.
                    // Example: 12 default fields and a report with 3 give a boundary of 12 in a
                    // list of 15.
                    iViewFieldsCount = oView.Fields.Count;
                    oViewReport = m_oDataAccess.GetView(ViewID);
                    oView.Fields.AddRange(oViewReport.Fields);
                }

                // The view is emptied so that it holds only the orders loaded by the branch below.
                // If neither branch adds items, every slip gets an empty Customers element.
                oView.ViewItems.Clear();


                // Top loads the orders of every work order group on every shipment in one query.
                // Bottom loads orders for the given work-order list with the caller's filter and
                // status. Either way the view then holds orders for all shipments, and the
                // per-shipment loop below picks each shipment's share.
                if (enumPaperWorkLocation == PaperWorkLocation.Top)
                {
                    ArrayList arrWorkOrderGroupIDs = new ArrayList();

                    // The shipment list is copied into an ArrayList for the helper, which collects
                    // the group IDs of all shipments. The out parameter replaces the empty list
                    // created just above.
                    GetWorkOrderGroupsFromShipment(new ArrayList(oShipmentList), out arrWorkOrderGroupIDs);

                    // The loaded orders are added to oView as view items. The loops below cast
                    // each item's Tag to WorkOrderViewTag, so every item must carry one.
                    m_oDataAccess.GetOrdersForWorkOrderGroup(oView, arrWorkOrderGroupIDs, string.Empty, Type);
                }
                else if (enumPaperWorkLocation == PaperWorkLocation.Bottom)
                {
                    // Bottom mode needs a non-null oWorkOrderList. The helper queries only when
                    // that list is non-empty and both filter and status are given.
                    GetWorkOrdersforPackingSlip(oView, oWorkOrderList, filterList, statusSearch, ExistWorkOrders);
                }

                // A null encoding makes XmlTextWriter write UTF-8 without an encoding attribute.
                // The file at Path is created or overwritten. No WriteStartDocument call is made,
                // so the file has no XML declaration.
                myXmlTextWriter = new XmlTextWriter(Path, null);

                myXmlTextWriter.Formatting = Formatting.Indented;
                // The file has one root PackingSlips element with one PackingSlip per shipment.
                // Each PackingSlip holds a Header and a Customers element, and each Customer child
                // carries its own WorkOrders list.
                myXmlTextWriter.WriteStartElement("PackingSlips");

                // Shipments are handled one at a time but share the same oView items. Changes made
                // to a WorkOrder while writing one shipment are therefore still present for later
                // shipments.
                for (int j = 0; j < oShipmentList.Count; j++)
                {
                    Shipment oShipment = oShipmentList[j];

                    // oWOL collects this shipment's orders on the no-view path; alOCL receives the
                    // per-customer groups from either path.
                    WorkOrderList oWOL = new WorkOrderList();
                    ArrayList alOCL = new ArrayList();


                    // Without a report view the orders are matched to this shipment and written
                    // one per work order group. With a report view the shipment's items are grouped
                    // by customer and written item by item, along with the report columns.
                    if(ViewID==Guid.Empty.ToString())
                    {
                        for (int i = 0; i < oView.ViewItems.Count; i++)
                        {
                            ViewItem viewItem = (ViewItem)oView.ViewItems[i];
                            // Every view item's Tag must be a WorkOrderViewTag. Any other tag
                            // makes this cast throw, which aborts the whole file through the catch
                            // below.
                            WorkOrderViewTag objOrder = (WorkOrderViewTag) viewItem.Tag;
                            WorkOrder order = objOrder.WorkOrder;

                            // An order belongs to the shipment when, for shipment number 0, its
                            // line item appears among a group's work orders, and otherwise when
                            // its WorkOrderGroupID equals a group's ID. For shipment number 0 the
                            // break leaves only the inner work-order loop, so an order whose line
                            // item appears in two groups is added once per group.
                            for(int k=0;k<oShipment.WorkOrderGroups.Count;k++)
                            {
                              WorkOrderGroup workOrderGroup = oShipment.WorkOrderGroups[k];

                              if(oShipment.ShipmentNumber==0)
                              {
                                  for(int l=0;l<workOrderGroup.WorkOrders.Count;l++)
                                  {
                                      WorkOrder workOrder = workOrderGroup.WorkOrders[l];

                                      if(order.LineItemID==workOrder.LineItemID)
                                      {
                                          oWOL.Add(order);
                                          break;
                                      }
                                  }
                              }
                              else if(order.WorkOrderGroupID==workOrderGroup.ID)
                              {
                                  oWOL.Add(order);
                                  break;
                              }
                            }

                        }

                        // Orders are sorted by drop number, then quote number, line number and
                        // work order number. SortMe returns the sorted list, which replaces oWOL.
                        // The customer grouping keeps this order within each customer, and
                        // customers appear in the order their first order reaches them.
                        oWOL.ClearSortOrder();
                        oWOL.AddSortColumn(WorkOrder.SortByDropNumber);
                        oWOL.AddSortColumn(WorkOrder.SortByQuoteNumber);
                        oWOL.AddSortColumn(WorkOrder.SortByLineNumber);
                        oWOL.AddSortColumn(WorkOrder.SortByWorkOrderNumber);
                        oWOL = oWOL.SortMe();

                        alOCL = GroupWorkOrdersByCustomer(oWOL);
                    }
                    else
                    {
                        // This removes split copies of a line item from the shipment's items before
                        // grouping, so each line item appears once per customer with its split count
                        // as the ship quantity.
                        IView oShipmentView = oView.CloneMe();
                        // The clone keeps the combined view's fields but starts empty, and only
                        // items that pass IsOrderInShipment are added. The same ViewItem objects
                        // are shared with oView, so GroupSplittedWorkOrders changes WorkOrders
                        // that oView also holds.
                        oShipmentView.ViewItems.Clear();
                        for (int i = 0; i < oView.ViewItems.Count; i++)
                        {
                            ViewItem viewItem = (ViewItem)oView.ViewItems[i];
                            if (IsOrderInShipment(((WorkOrderViewTag)viewItem.Tag).WorkOrder, oShipment))
                                oShipmentView.ViewItems.Add(viewItem);
                        }
                        // Must run before the customer grouping. It removes later copies of a line
                        // item from oShipmentView and sets the remaining copy's container code,
                        // work order number and quantities.
                        GroupSplittedWorkOrders(oShipmentView);
                        alOCL = GroupWorkOrdersByCustomer(oShipmentView);
                    }

                    // Each PackingSlip starts with the shipment header. The Header element
                    // receives only shipment fields, never order data.
                    myXmlTextWriter.WriteStartElement("PackingSlip");

                    myXmlTextWriter.WriteStartElement("Header",null);
                    GenerateShipmentInfo(myXmlTextWriter, oShipment);

                    myXmlTextWriter.WriteEndElement();

                    // Customers holds one Customer per distinct name, first address line and city,
                    // in the order the grouping produced.
                    myXmlTextWriter.WriteStartElement("Customers",null);

                    if (ViewID == Guid.Empty.ToString())
                    {
                        // oWOG and alLI live across all customers of this shipment. oWOG is the
                        // group of the order last examined, and alLI holds the line item IDs
                        // already adjusted for that group. Both reset only when the group ID
                        // changes.
                        WorkOrderGroup oWOG = new WorkOrderGroup();
                        ArrayList alLI = new ArrayList();

                        for (int i = 0; i < alOCL.Count; i++)
                        {
                            CustomerWorkOrders oCWOs = (CustomerWorkOrders)alOCL[i];
                            // oWOGList is renewed for every customer, so each customer lists only
                            // its own groups.
                            WorkOrderGroupList oWOGList = new WorkOrderGroupList();
                            WorkOrderList oWOLFirst = new WorkOrderList();

                            myXmlTextWriter.WriteStartElement("Customer",null);
                            GenerateCustomerInfo(myXmlTextWriter, oCWOs.CustInfo);

                            myXmlTextWriter.WriteStartElement("WorkOrders",null);
                            for (int j1 = 0; j1 < oCWOs.WorkOrders.Count; j1++)
                            {
                                WorkOrder order = oCWOs.WorkOrders[j1];

                                // A new group run starts whenever an order's group differs from
                                // the current one. Its shipment group is looked up and takes that
                                // order's comment, replacing what the group held; this writes into
                                // the shipment's own WorkOrderGroup object. When no shipment group
                                // matches, oWOG ends as a fresh WorkOrderGroup carrying the
                                // comment.
                                if (oWOG.ID != order.WorkOrderGroupID)
                                {
                                    alLI.Clear();

                                    for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
                                    {
                                        oWOG = oShipment.WorkOrderGroups[k];

                                        if (order.WorkOrderGroupID == oWOG.ID)
                                        {
                                            oWOG.Comment = order.Comment;
                                            break;
                                        }
                                        else
                                        {
                                            // A fresh group is created on each non-matching pass.
                                            // If a later group matches, the loop ends with the
                                            // shipment's group; the fresh group remains only when
                                            // none match.
                                            oWOG = new WorkOrderGroup();
                                            oWOG.Comment = order.Comment;
                                        }
                                    }
                                }

                                else if (order.Comment.Length > 0)
                                {
                                    // No break is added while the joined comment is still empty,
                                    // so "" followed by "B" gives "B" with no leading line break.
                                    if (oWOG.Comment.Length > 0)
                                        oWOG.Comment += System.Environment.NewLine;

                                    oWOG.Comment += order.Comment;
                                }
                                // Check if duplicate LineItemIDs exist (Dimensioning with material summary)

                                bool bFound = false;

                                for (int i1 = 0; i1 < alLI.Count; i1++)
                                {
                                    // LineItemID is compared through its string form against each
                                    // stored ID's string form, so the boxed IDs in alLI need no
                                    // cast.
                                    if (order.LineItemID.ToString() == Convert.ToString(alLI[i1]))
                                    {
                                        bFound = true;
                                        break;
                                    }
                                }

                                // Only the first order of each line item within a run is adjusted,
                                // taking the group's container code, shipped quantity, quantity
                                // and group number. These assignments change the WorkOrder object
                                // itself, so the values stay on it for any later shipment or
                                // customer that lists it.
                                if (!bFound)
                                {
                                    alLI.Add(order.LineItemID);

                                    order.ContainerCode = oWOG.ContainerCode;
                                    order.QuantityShipped = oWOG.ShippedQuantity;
                                    order.WorkOrderQty = oWOG.Quantity;
                                    order.WorkOrderNumber = oWOG.WorkOrderGroupNumber;

                                    // Each group is listed once per customer, with its first
                                    // adjusted order kept alongside it for writing. WorkOrderGroup
                                    // does not override Equals, so Contains compares references.
                                    if (!oWOGList.Contains(oWOG))
                                    {
                                        oWOGList.Add(oWOG);
                                        oWOLFirst.Add(order);
                                    }
                                }
                            }

                            // oWOGList and oWOLFirst were filled together, so index i1 pairs each
                            // group with the order recorded for it. Example: orders (group G1,
                            // line L1, comment "x"), (G1, L2, "y") and (G2, L3, "") give two
                            // WorkOrder elements. The first is the L1 order with comment "x" +
                            // NewLine + "y"; the second is the L3 order with an empty comment.
                            for (int i1 = 0; i1 < oWOGList.Count; i1++)
                            {
                                WorkOrderGroup oWOG1 = oWOGList[i1];
                                // Only the first adjusted work order of each group is written,
                                // carrying the comment joined from all of the group's orders.
                                WorkOrder wo = oWOLFirst[i1];

                                // The order's own Comment is overwritten with the group's joined
                                // text before writing, and that change stays on the WorkOrder.
                                wo.Comment = oWOG1.Comment;

                                myXmlTextWriter.WriteStartElement("WorkOrder",null);
                                GenerateWorkOrder(myXmlTextWriter, wo, oShipment);

                                myXmlTextWriter.WriteEndElement();
                            }
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.Flush();

                        }
                    }
                    else
                    {
                        // With a report view, the grouping returns ViewClient objects, each
                        // holding its customer's view items. Every item is written as its own
                        // WorkOrder, so copies already merged by GroupSplittedWorkOrders appear
                        // only once.
                        for (int i = 0; i < alOCL.Count; i++)
                        {
                            ViewClient oVC = (ViewClient)alOCL[i];

                            myXmlTextWriter.WriteStartElement("Customer",null);
                            // The CustomerInfo is read through the CustomerWorkOrders cast, the
                            // same way the grouping stored it.
                            GenerateCustomerInfo(myXmlTextWriter, ((CustomerWorkOrders)oVC).CustInfo);

                            myXmlTextWriter.WriteStartElement("WorkOrders",null);
                            for (int j1 = 0; j1 < oVC.View.ViewItems.Count; j1++)
                            {
                                ViewItem viewItem = (ViewItem)oVC.View.ViewItems[j1];

                                myXmlTextWriter.WriteStartElement("WorkOrder",null);
                                // The combined view and the boundary count are passed so
                                // GenerateWorkOrder can pair the item's trailing values with the
                                // report's field names.
                                GenerateWorkOrder(myXmlTextWriter, viewItem, oView, iViewFieldsCount, oShipment);

                                myXmlTextWriter.WriteEndElement();
                            }
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.Flush();
                        }
                    }

                    // These two calls close Customers and then PackingSlip. They must stay
                    // balanced with the start calls above, or following shipments would nest
                    // inside the wrong element.
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteEndElement();
                }

                // Closes the root PackingSlips element. It is reached only when every shipment was
                // written without an exception.
                myXmlTextWriter.WriteEndElement();
            }
            catch (Exception ex)
            {
                // Any exception, whether from data access, a cast or writing, is shown to the user
                // in an error dialog and not rethrown. The caller returns normally and cannot tell
                // from the call whether the file is complete.
                ZALDETIA.Errorhandler.ErrorHandler err = new ZALDETIA.Errorhandler.ErrorHandler(ex);
                err.ShowDialog();
                err.Dispose();
            }
            finally
            {
                // Runs after success and after the catch. The writer is null only when the failure
                // came before it was created, for example while loading the view. Close also
                // closes the underlying file.
                if (myXmlTextWriter != null)
                {
                    myXmlTextWriter.Flush();
                    myXmlTextWriter.Close();
                }
                myXmlTextWriter = null;
            }

        }

        /// <summary>
        /// Collects the ID of every work order group on every shipment into the out list, in
        /// shipment order and then group order. It also builds a text list of the same IDs in
        /// quotes; for groups with IDs a and b that text is "WorkOrderGroupID in('a','b')". A group
        /// listed on two shipments is added twice, and each entry must be a Shipment or the cast
        /// throws.
        /// </summary>
        private string GetWorkOrderGroupsFromShipment(ArrayList oShipmentList, out ArrayList oWorkOrderGroupIDs)
        {

            string WorkOrderGroupID = "WorkOrderGroupID in(";
            oWorkOrderGroupIDs = new ArrayList();
            for (int i = 0; i < oShipmentList.Count; ++i)
            {
                Shipment oShipment = (Shipment)oShipmentList[i];

                for (int j = 0; j < oShipment.WorkOrderGroups.Count; j++)
                {
                    WorkOrderGroup oWOG = oShipment.WorkOrderGroups[j];
                    oWorkOrderGroupIDs.Add(oWOG.ID);
                    WorkOrderGroupID = WorkOrderGroupID + "'" + oWOG.ID.ToString() + "',";
                }

            }

            // Removes the trailing comma before closing the parenthesis. With no groups, the
            // character removed is the opening parenthesis itself, giving "WorkOrderGroupID in)".
            WorkOrderGroupID = WorkOrderGroupID.Substring(0, WorkOrderGroupID.Length - 1) + ")";




            return WorkOrderGroupID;
        }

        /// <summary>
        /// Merges copies of the same line item in the view. For each item it counts the later items
        /// with the same LineItemID, marks them for removal, and sets the item's container code,
        /// work order number and total shipped quantity from the data access. WorkOrderQty becomes
        /// the copy count when copies exist, 1 when the line item is recorded as split, and the
        /// order's Quantity otherwise. Example: three copies at positions 0, 1 and 2 leave position
        /// 0 with WorkOrderQty 3.
        /// </summary>
        private void GroupSplittedWorkOrders(IView oView)
        {
            // The clone only holds the items to remove. Removal waits until after the scan so that
            // indexes in the loops stay valid.
            IView oViewSplittedOrders = oView.CloneMe();

            for (int i = 0; i < oView.ViewItems.Count; i++)
            {
                int iSplitCount = 0;
                bool flag_OriginalOrder_MultipleSplits = false;

                ViewItem viewItemFast = (ViewItem)oView.ViewItems[i];
                WorkOrderViewTag objWorkOrderFast = (WorkOrderViewTag)viewItemFast.Tag;
                WorkOrder orderFast = objWorkOrderFast.WorkOrder;

                // Scans backwards from the last item down to i + 1, so only later copies are
                // counted; an earlier copy already counted this one when it was visited. Later
                // copies are also visited as orderFast and get their own values before being
                // removed. With three copies, the middle one adds the last copy to the removal
                // list a second time.
                for (int j = oView.ViewItems.Count - 1; j > i; j--)
                {
                    ViewItem viewItemSlow = (ViewItem)oView.ViewItems[j];
                    WorkOrderViewTag objWorkOrderSlow = (WorkOrderViewTag)viewItemSlow.Tag;
                    WorkOrder orderSlow = objWorkOrderSlow.WorkOrder;

                    if (orderFast.LineItemID == orderSlow.LineItemID)
                    {
                        flag_OriginalOrder_MultipleSplits = true;
                        iSplitCount++;

                        oViewSplittedOrders.ViewItems.Add(viewItemSlow);
                    }
                }
                if (flag_OriginalOrder_MultipleSplits)
                {
                    // Container code is looked up by the order's WorkOrderGroupID, while the work
                    // order number and total shipped quantity are looked up by line item. These
                    // calls run for every item, copies included, so each item costs three or four
                    // queries.
                    orderFast.ContainerCode = m_oDataAccess.GetContainerCodeForLineItem(orderFast.WorkOrderGroupID);
                    orderFast.WorkOrderNumber = m_oDataAccess.GetWorkOrderNumberForLineItem(orderFast.LineItemID.ToString());
                    orderFast.QuantityShipped = m_oDataAccess.GetTotalQuantityShipped(orderFast.LineItemID);
                    orderFast.WorkOrderQty = (double)(iSplitCount + 1);
                }
                else
                {
                    orderFast.ContainerCode = m_oDataAccess.GetContainerCodeForLineItem(orderFast.WorkOrderGroupID);
                    orderFast.WorkOrderNumber = m_oDataAccess.GetWorkOrderNumberForLineItem(orderFast.LineItemID.ToString());
                    orderFast.QuantityShipped = m_oDataAccess.GetTotalQuantityShipped(orderFast.LineItemID);

                    // Without later copies in the view, the database decides: a line item recorded
                    // as split ships 1, and any other line item ships its full Quantity.
                    if (m_oDataAccess.IsWorkOrderSplit(orderFast.LineItemID.ToString()))
                    {
                        orderFast.WorkOrderQty = 1;
                    }
                    else
                    {
                        orderFast.WorkOrderQty = orderFast.Quantity;
                    }
                }
            }
            // Removing by item rather than by index keeps the first copy of each line item in
            // place. The removal list may name the same item more than once.
            for (int k = 0; k < oViewSplittedOrders.ViewItems.Count; k++)
            {
                ViewItem viewItem = (ViewItem)oViewSplittedOrders.ViewItems[k];
                oView.ViewItems.Remove(viewItem);
            }
        }


        /// <summary>
        /// Same merging as the view overload, applied directly to a WorkOrderList. Later orders
        /// with the same LineItemID are counted, given their own values, and then removed, leaving
        /// the first copy with the combined quantity.
        /// </summary>
        private void GroupSplittedWorkOrders(WorkOrderList oWOL)
        {
            WorkOrderList oWOLSplittedOrders = new WorkOrderList();

            for (int i = 0; i < oWOL.Count; i++)
            {
                int iSplitCount = 0;
                bool flag_OriginalOrder_MultipleSplits = false;

                WorkOrder orderFast = oWOL[i];

                for (int j = oWOL.Count - 1; j > i; j--)
                {
                    WorkOrder orderSlow = oWOL[j];

                    if (orderFast.LineItemID == orderSlow.LineItemID)
                    {
                        flag_OriginalOrder_MultipleSplits = true;
                        iSplitCount++;

                        oWOLSplittedOrders.Add(orderSlow);
                    }
                }

                if (flag_OriginalOrder_MultipleSplits)
                {
                    orderFast.ContainerCode = m_oDataAccess.GetContainerCodeForLineItem(orderFast.WorkOrderGroupID);
                    orderFast.WorkOrderNumber = m_oDataAccess.GetWorkOrderNumberForLineItem(orderFast.LineItemID.ToString());
                    orderFast.QuantityShipped = m_oDataAccess.GetTotalQuantityShipped(orderFast.LineItemID);
                    orderFast.WorkOrderQty = (double)(iSplitCount + 1);
                }
                else
                {
                    orderFast.ContainerCode = m_oDataAccess.GetContainerCodeForLineItem(orderFast.WorkOrderGroupID);
                    orderFast.WorkOrderNumber = m_oDataAccess.GetWorkOrderNumberForLineItem(orderFast.LineItemID.ToString());
                    orderFast.QuantityShipped = m_oDataAccess.GetTotalQuantityShipped(orderFast.LineItemID);

                    if (m_oDataAccess.IsWorkOrderSplit(orderFast.LineItemID.ToString()))
                    {
                        orderFast.WorkOrderQty = 1;
                    }
                    else
                    {
                        orderFast.WorkOrderQty = orderFast.Quantity;
                    }
                }
            }
            for (int k = 0; k < oWOLSplittedOrders.Count; k++)
            {
                WorkOrder order = oWOLSplittedOrders[k];
                oWOL.Remove(order);
            }
        }

        /// <summary>
        /// Groups view items by ship-to customer, building a CustomerInfo from each order's
        /// shipping fields and shipment number. An item joins an existing entry when name, first
        /// address line and city match, ignoring case and outer spaces; otherwise a new ViewClient
        /// starts. The first item seen sets the customer's other fields, such as phone or zone,
        /// even when later items differ.
        /// </summary>
        private ArrayList GroupWorkOrdersByCustomer(IView oView)
        {
            ViewClient oVC = null;

            ArrayList alOCL = new ArrayList();

            for (int i = 0; i < oView.ViewItems.Count; i++)
            {
                ViewItem viewItem = (ViewItem)oView.ViewItems[i];
                WorkOrderViewTag objOrder = (WorkOrderViewTag) viewItem.Tag;
                WorkOrder order = objOrder.WorkOrder;
                CustomerInfo oCI = new CustomerInfo();

                // ShippingNumber comes from the order's ShipmentNumber and is written as the
                // customer's Number element.
                oCI.ShippingNumber = order.ShipmentNumber;
                oCI.ShippingName = order.ShippingName;
                oCI.ShippingAddress1 = order.ShippingAddress1;
                oCI.ShippingAddress2 = order.ShippingAddress2;
                oCI.ShippingAddress3 = order.ShippingAddress3;
                oCI.ShippingCity = order.ShippingCity;
                oCI.ShippingState = order.ShippingState;
                oCI.ShippingZip = order.ShippingZip;
                oCI.ShippingPhone = order.ShippingPhone;
                oCI.ShippingFax = order.ShippingFax;
                oCI.ShippingIntegrationID = order.ShippingIntegrationID;
                oCI.ShippingBranch = order.ShippingBranch;
                oCI.ShippingZone = order.ShippingZone;
                oCI.ShippingZone2 = order.ShippingZone2;
                oCI.ShippingMethod = order.ShippingMethod;
                oCI.ShippingMethod2 = order.ShippingMethod2;
                oCI.ShippingClientIntegrationID = order.ClientIntegrationID;

                // The search casts every entry to CustomerWorkOrders, so the ViewClient entries
                // stored here must be usable as that type.
                int iFoundIndex = FindCustomerInfo(alOCL, oCI);

                if (iFoundIndex >= 0)
                {
                    oVC = (ViewClient)alOCL[iFoundIndex];
                    oVC.View.ViewItems.Add(viewItem);
                }
                else
                {
                    oVC = new ViewClient();
                    ((CustomerWorkOrders)oVC).CustInfo = oCI;
                    oVC.View.ViewItems.Add(viewItem);

                    alOCL.Add(oVC);
                }
            }

            return alOCL;

        }

        /// <summary>
        /// List counterpart of the view overload. It uses the same matching on name, first address
        /// line and city, and produces CustomerWorkOrders entries in order of first appearance.
        /// Each entry holds its WorkOrders in the order they appear in oWOL.
        /// </summary>
        private ArrayList GroupWorkOrdersByCustomer(WorkOrderList oWOL)
        {
            CustomerWorkOrders oCWOs = null;

            ArrayList alOCL = new ArrayList();

            for (int i = 0; i < oWOL.Count; i++)
            {
                WorkOrder order = oWOL[i];
                CustomerInfo oCI = new CustomerInfo();

                oCI.ShippingNumber = order.ShipmentNumber;
                oCI.ShippingName = order.ShippingName;
                oCI.ShippingAddress1 = order.ShippingAddress1;
                oCI.ShippingAddress2 = order.ShippingAddress2;
                oCI.ShippingAddress3 = order.ShippingAddress3;
                oCI.ShippingCity = order.ShippingCity;
                oCI.ShippingState = order.ShippingState;
                oCI.ShippingZip = order.ShippingZip;
                oCI.ShippingPhone = order.ShippingPhone;
                oCI.ShippingFax = order.ShippingFax;
                oCI.ShippingIntegrationID = order.ShippingIntegrationID;
                oCI.ShippingBranch = order.ShippingBranch;
                oCI.ShippingZone = order.ShippingZone;
                oCI.ShippingZone2 = order.ShippingZone2;
                oCI.ShippingMethod = order.ShippingMethod;
                oCI.ShippingMethod2 = order.ShippingMethod2;
                oCI.ShippingClientIntegrationID = order.ClientIntegrationID;

                int iFoundIndex = FindCustomerInfo(alOCL, oCI);

                if (iFoundIndex >= 0)
                {
                    oCWOs = (CustomerWorkOrders)alOCL[iFoundIndex];
                    oCWOs.WorkOrders.Add(order);
                }
                else
                {
                    oCWOs = new CustomerWorkOrders();
                    oCWOs.CustInfo = oCI;
                    oCWOs.WorkOrders.Add(order);
                    alOCL.Add(oCWOs);
                }
            }

            return alOCL;

        }

        /// <summary>
        /// Writes the shipment's number, name, zone, method, tracking number, dates and notes as
        /// child elements of the Header opened by the caller.
        /// </summary>
        private void GenerateShipmentInfo(XmlTextWriter myXmlTextWriter, Shipment shipment)
        {
            myXmlTextWriter.WriteStartElement("Number");
            myXmlTextWriter.WriteString(shipment.ShipmentNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(shipment.Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShipZone");
            myXmlTextWriter.WriteString(shipment.ShippingZone);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShipMethod");
            myXmlTextWriter.WriteString(shipment.ShippingMethod);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TrackingNumber");
            myXmlTextWriter.WriteString(shipment.TrackingNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShipDate");
            // DateTime.MinValue marks an unset date: the element is still written but left empty.
            // Set dates use ToShortDateString, so their format follows the current culture.
            if (shipment.ShipDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(shipment.ShipDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LoadDate");

            if (shipment.LoadDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(shipment.LoadDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Notes");
            myXmlTextWriter.WriteString(shipment.Notes);
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Writes the grouped customer's number, integration IDs, name, address lines, city, state,
        /// zip, phone, fax, zones and methods as child elements of the open Customer element,
        /// always in this fixed order.
        /// </summary>
        private void GenerateCustomerInfo(XmlTextWriter myXmlTextWriter, CustomerInfo oCI)
        {
            myXmlTextWriter.WriteStartElement("Number");
            myXmlTextWriter.WriteString(oCI.ShippingNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ClientIntegrationID");
            myXmlTextWriter.WriteString(oCI.ShippingClientIntegrationID);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IntegrationID");
            myXmlTextWriter.WriteString(oCI.ShippingIntegrationID);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(oCI.ShippingName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShippingAddress1");
            myXmlTextWriter.WriteString(oCI.ShippingAddress1);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShippingAddress2");
            myXmlTextWriter.WriteString(oCI.ShippingAddress2);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShippingAddress3");
            myXmlTextWriter.WriteString(oCI.ShippingAddress3);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("City");
            myXmlTextWriter.WriteString(oCI.ShippingCity);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("State");
            myXmlTextWriter.WriteString(oCI.ShippingState);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Zip");
            myXmlTextWriter.WriteString(oCI.ShippingZip);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Phone");
            myXmlTextWriter.WriteString(oCI.ShippingPhone);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Fax");
            myXmlTextWriter.WriteString(oCI.ShippingFax);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Zone");
            myXmlTextWriter.WriteString(oCI.ShippingZone);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Zone2");
            myXmlTextWriter.WriteString(oCI.ShippingZone2);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Method");
            myXmlTextWriter.WriteString(oCI.ShippingMethod);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Method2");
            myXmlTextWriter.WriteString(oCI.ShippingMethod2);
            myXmlTextWriter.WriteEndElement();
        }


        /// <summary>
        /// Writes the standard work order elements, then one element per report field with the
        /// item's value for it. addLogoCount counts Logo fields among the first iStartFrom default
        /// fields, and iValueStart is the number of report fields. The item's last iValueStart
        /// values pair with fields offset by addLogoCount, which assumes the item holds no values
        /// for logo fields. Example: 10 default fields with 1 logo plus 3 report fields give 13
        /// fields; an item with 12 values pairs values 9 to 11 with fields 10 to 12.
        /// </summary>
        private void GenerateWorkOrder(XmlTextWriter myXmlTextWriter, ViewItem oViewItem, IView oView, int iStartFrom, Shipment shipment)
        {
            WorkOrderViewTag objOrder = (WorkOrderViewTag) oViewItem.Tag;
            WorkOrder order = objOrder.WorkOrder;

            GenerateWorkOrder(myXmlTextWriter, order, shipment);

            int addLogoCount = 0;

            for (int i = 0; i < iStartFrom; i++)
            {
                ViewField viewField = (ViewField)oView.Fields[i];

                if (viewField.FieldType == ViewFieldType.Logo)
                    addLogoCount = addLogoCount + 1;
            }

            int iValueStart = oView.Fields.Count - iStartFrom;

            for (int i = oViewItem.Fields.Count - iValueStart; i < oViewItem.Fields.Count; i++)
            {
                IViewValue viewfield = oViewItem.Fields[i];
                ViewField viewField = (ViewField)oView.Fields[i + addLogoCount];

                // Report field names become element names. Spaces, brackets, slashes, backslashes,
                // commas, '#', quotes and markup characters are removed. Names that still contain
                // characters not allowed in an XML name make WriteStartElement throw, which aborts
                // the whole file.
                myXmlTextWriter.WriteStartElement(EscapeXMLStartElement(viewField.Name.Trim()),null);
                // Convert.ToString turns a null value into an empty string, so such a field is
                // written as an empty element.
                myXmlTextWriter.WriteString(Convert.ToString(viewfield.Value));
                myXmlTextWriter.WriteEndElement();
            }
        }

        /// <summary>
        /// Writes one work order's elements: identifiers and dates, job and PO data, BillTo, SoldTo
        /// and ShipTo blocks, quote header values, prices and quantities, then dealer and assembly
        /// extras when the configuration enables them. Many values come from the data access, so
        /// each work order written costs several queries.
        /// </summary>
        private void GenerateWorkOrder(XmlTextWriter myXmlTextWriter, WorkOrder order, Shipment shipment)
        {
            myXmlTextWriter.WriteStartElement("SalesOrderNumber",null);
            myXmlTextWriter.WriteString(order.SalesOrderNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LineItemNumber",null);
            myXmlTextWriter.WriteString(order.LineNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("WorkOrderNumber");
            myXmlTextWriter.WriteString(order.WorkOrderNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShipDate");

            // As in the header, a MinValue date leaves the element empty instead of writing the
            // minimum date.
            if (order.ShipDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(order.ShipDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PlanShipDate");

            if (order.PlanShipDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(order.PlanShipDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RequestedDate");

            if (order.RequestDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(order.RequestDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CompletedDate");

            if (order.CompletedDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(order.CompletedDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("JobName");
            myXmlTextWriter.WriteString(order.JobName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("OrderDate");

            if (order.OrderDate != DateTime.MinValue)
                myXmlTextWriter.WriteString(order.OrderDate.ToShortDateString());

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Quantity");
            myXmlTextWriter.WriteString(order.Quantity.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PONumber");
            myXmlTextWriter.WriteString(order.PONumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Warehouse");
            myXmlTextWriter.WriteString(order.Warehouse);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ContainerCode");
            myXmlTextWriter.WriteString(order.ContainerCode);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ContactInformation");
            // WriteRaw copies ContactInformation into the file without escaping. Any markup it
            // contains becomes part of the document and must be well formed for the file to load.
            myXmlTextWriter.WriteRaw(order.ContactInformation);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("TrackingNumber");
            myXmlTextWriter.WriteString(order.TrackingNumber);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("WorkOrderComment");
            myXmlTextWriter.WriteString(order.Comment);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("BillTo");
            // BillTo takes the order's billing fields and SoldTo the order's Shipping* fields.
            // ShipTo takes the separate Ship* fields, which internal shipments replace below.
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(order.BillName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address1");
            myXmlTextWriter.WriteString(order.BillAddress1);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address2");
            myXmlTextWriter.WriteString(order.BillAddress2);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address3");
            myXmlTextWriter.WriteString(order.BillAddress3);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("City");
            myXmlTextWriter.WriteString(order.BillCity);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("State");
            myXmlTextWriter.WriteString(order.BillState);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Zip");
            myXmlTextWriter.WriteString(order.BillZip);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Phone");
            myXmlTextWriter.WriteString(order.BillPhone);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Fax");
            myXmlTextWriter.WriteString(order.BillFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SoldTo");
            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(order.ShippingName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address1");
            myXmlTextWriter.WriteString(order.ShippingAddress1);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address2");
            myXmlTextWriter.WriteString(order.ShippingAddress2);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address3");
            myXmlTextWriter.WriteString(order.ShippingAddress3);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("City");
            myXmlTextWriter.WriteString(order.ShippingCity);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("State");
            myXmlTextWriter.WriteString(order.ShippingState);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Zip");
            myXmlTextWriter.WriteString(order.ShippingZip);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Phone");
            myXmlTextWriter.WriteString(order.ShippingPhone);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Fax");
            myXmlTextWriter.WriteString(order.ShippingFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShipTo");

            // For an internal shipment with a receiving branch set, the branch's name and address
            // from GetBranch replace the order's Ship* fields, and Address3 is cleared. The new
            // values are stored on the WorkOrder, so they persist after this call. With no branch,
            // a branch ID whose text is the empty-GUID text or "0", or no rows, the order's own
            // ship-to address is written.
            if (shipment.IsInternal)
            {
                System.Data.DataTable dt = null;
                if ( !( shipment.ReceivingBranchID.ToString() == Guid.Empty.ToString() || shipment.ReceivingBranchID.ToString() == "0") )
                {
                   dt = m_oDataAccess.GetBranch(shipment.ReceivingBranchID);}
                if (dt != null)
                {
                    if (dt.Rows.Count > 0)
                    {
                        // Only the first returned row is used. Columns are read by name, and
                        // ToString turns a DBNull into an empty string.
                        order.ShipName =  dt.Rows[0]["Name"].ToString();
                        order.ShipAddress1 =  dt.Rows[0]["Address1"].ToString();
                        order.ShipAddress2 =  dt.Rows[0]["Address2"].ToString();
                        order.ShipAddress3 =  string.Empty;
                        order.ShipCity =  dt.Rows[0]["City"].ToString();
                        order.ShipState =  dt.Rows[0]["State"].ToString();
                        order.ShipZip =  dt.Rows[0]["Zip"].ToString();
                        order.ShipFax =  dt.Rows[0]["Fax"].ToString();
                        order.ShipPhone =  dt.Rows[0]["Phone"].ToString();
                    }
                }
            }

            myXmlTextWriter.WriteStartElement("Name");
            myXmlTextWriter.WriteString(order.ShipName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address1");
            myXmlTextWriter.WriteString(order.ShipAddress1);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address2");
            myXmlTextWriter.WriteString(order.ShipAddress2);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Address3");
            myXmlTextWriter.WriteString(order.ShipAddress3);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("City");
            myXmlTextWriter.WriteString(order.ShipCity);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("State");
            myXmlTextWriter.WriteString(order.ShipState);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Zip");
            myXmlTextWriter.WriteString(order.ShipZip);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Phone");
            myXmlTextWriter.WriteString(order.ShipPhone);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Fax");
            myXmlTextWriter.WriteString(order.ShipFax);
            myXmlTextWriter.WriteEndElement();
            // ShippingComment is written inside ShipTo, before the next end call closes it. Its
            // value, like SalesTerms through Freight and SalesPerson, is read by key from the
            // order's QuoteHeader through the data access.
            myXmlTextWriter.WriteStartElement("ShippingComment",null);
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "shipcomment"));

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SalesTerms");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "salesterms"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Supplied");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "supplied"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Screen");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "screen"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Freight");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "freight"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShippingMethod");
            myXmlTextWriter.WriteString(order.WOShippingMethod);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Description");
            myXmlTextWriter.WriteString(order.Description);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ExtendedPrice");
            // ExtendedPrice uses TotalDealerExtended with default number formatting, while the
            // customer prices below use the "N" format.
            myXmlTextWriter.WriteString(order.TotalDealerExtended.ToString());
            myXmlTextWriter.WriteEndElement();

            // Both Comment and RoomComment carry order.Room. The work order's own comment goes in
            // WorkOrderComment above.
            myXmlTextWriter.WriteStartElement("Comment");
            myXmlTextWriter.WriteString(order.Room);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("QuantityOrdered");
            myXmlTextWriter.WriteString(order.Quantity.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("DropNumber");
            myXmlTextWriter.WriteString(order.DropNumber.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("PreviousShippedQuantity");
            myXmlTextWriter.WriteString(order.QuantityShipped.ToString());
            myXmlTextWriter.WriteEndElement();

            // Total shipped is the quantity loaded on this shipment plus what shipped before.
            // Example: WorkOrderLoadedQty 2 and QuantityShipped 5 give TotalShippedQuantity 7,
            // with PreviousShippedQuantity 5 and CurrentShippedQuantity 2. QuantityShipped was set
            // earlier, from the group's shipped quantity without a view or from
            // GetTotalQuantityShipped with one.
            double iAllShippedQuantity = order.WorkOrderLoadedQty + order.QuantityShipped;

            myXmlTextWriter.WriteStartElement("TotalShippedQuantity");
            myXmlTextWriter.WriteString(iAllShippedQuantity.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CurrentShippedQuantity");
            myXmlTextWriter.WriteString(Convert.ToString(order.WorkOrderLoadedQty));
            myXmlTextWriter.WriteEndElement();

            // Back orders are counted per shipment and line item by the data access, so every
            // order of the same line item on one shipment shows the same number.
            double iBackOrderedQuantity = m_oDataAccess.GetNumberOfBackOrdersForLineItemOnShipment(shipment.ID, order.LineItemID);

            myXmlTextWriter.WriteStartElement("QuantityBackOrdered");
            myXmlTextWriter.WriteString(iBackOrderedQuantity.ToString());
            myXmlTextWriter.WriteEndElement();

            // ShipQuantity is WorkOrderQty as set by the grouping steps. It is the group quantity,
            // the number of merged copies, 1 for a split line item, or the order's Quantity.
            myXmlTextWriter.WriteStartElement("ShipQuantity");
            myXmlTextWriter.WriteString(order.WorkOrderQty.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("Image");
            myXmlTextWriter.WriteString(order.LineItemImage.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LIMImage");
            myXmlTextWriter.WriteString(order.LineItemMasterImage.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CustomerPrice");
            // The "N" format uses the current culture's separators with its default decimals;
            // under US English settings 1234.5 becomes "1,234.50".
            myXmlTextWriter.WriteString(order.CustomerPrice.ToString("N"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("CustomerExtendedPrice");
            myXmlTextWriter.WriteString(order.CustomerExtendedPrice.ToString("N"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("SalesPerson");
            myXmlTextWriter.WriteString(m_oDataAccess.GetQuoteHeaderFieldValueByXML(order.QuoteHeader, "salesperson"));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RoomComment");
            myXmlTextWriter.WriteString(order.Room);
            myXmlTextWriter.WriteEndElement();

            // PO-related elements are written only in dealer systems, following the same
            // DealerSystem flag that chose the default view's fields.
            if (m_oDataAccess.SchedulerConfiguration.DealerSystem)
            {
                myXmlTextWriter.WriteStartElement("PONumbers");
                myXmlTextWriter.WriteString(order.PONumbers);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("POVendor");
                myXmlTextWriter.WriteString(order.POVendor);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("POExpectedDate");
                myXmlTextWriter.WriteString(order.POExpectedDate);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("LastReceivedDate");
                myXmlTextWriter.WriteString(order.LastReceivedDate);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("ActualReceivedDate");
                myXmlTextWriter.WriteString(order.ActualReceivedDate);
                myXmlTextWriter.WriteEndElement();
            }

            // ExtraDataXML is reformatted by the data access and written raw. Its elements become
            // direct children of WorkOrder and must be well formed.
            myXmlTextWriter.WriteRaw(m_oDataAccess.ReformatExtraData(order.ExtraDataXML.ToString()));

            // With split assemblies allowed, the group's assembly sequences are listed; an empty
            // list writes no Assemblies element at all. IsLoaded is written through bool.ToString,
            // as "True" or "False".
            if (m_oDataAccess.SchedulerConfiguration.AllowSplitAssemblies)
            {
                List<AssemblySequence> assemblySequences = m_oDataAccess.GetAssemblySequencesByWorkOrderGroupID(order.WorkOrderGroupID);

                if(assemblySequences.Count > 0)
                {
                    myXmlTextWriter.WriteStartElement("Assemblies");

                    foreach (AssemblySequence assemblySequence in assemblySequences)
                    {
                        myXmlTextWriter.WriteStartElement("Assembly");
                        myXmlTextWriter.WriteStartElement("Name");
                        myXmlTextWriter.WriteString(assemblySequence.AssemblyName);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("SequenceNumber");
                        myXmlTextWriter.WriteString(assemblySequence.SequenceNumber.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("WorkOrderNumber");
                        myXmlTextWriter.WriteString(assemblySequence.WorkOrderNumber);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("Description");
                        myXmlTextWriter.WriteString(assemblySequence.AssemblyDescription);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("IsLoaded");
                        myXmlTextWriter.WriteString(assemblySequence.IsLoaded.ToString());
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteEndElement();
                    }

                    myXmlTextWriter.WriteEndElement();
                }
            }

        }


        /// <summary>
        /// Linear search returning the index of the first entry whose name, first address line and
        /// city match, or -1 when none does. Other fields, including the shipment number, play no
        /// part. Each entry is cast to CustomerWorkOrders.
        /// </summary>
        private int FindCustomerInfo(ArrayList alCustomers, CustomerInfo oCI)
        {
            int iReturn = -1;

            for (int i = 0; i < alCustomers.Count; i++)
            {
                CustomerWorkOrders oCWOs = (CustomerWorkOrders)alCustomers[i];
                CustomerInfo oCIFromList = oCWOs.CustInfo;

                if (IsStringsMatch(oCIFromList.ShippingName, oCI.ShippingName) &&
                    IsStringsMatch(oCIFromList.ShippingAddress1, oCI.ShippingAddress1) &&
                    IsStringsMatch(oCIFromList.ShippingCity, oCI.ShippingCity))
                {
                    iReturn = i;
                    break;
                }
            }

            return iReturn;
        }

        /// <summary>
        /// Turns a view field name into text usable as an element name, here and in the
        /// advanced shipping control's export. Characters that are not valid in XML names, such as
        /// '&amp;', quotes and backslashes, are removed along with spaces and the listed
        /// punctuation. For example, "Unit Price (USD)" becomes "UnitPriceUSD".
        /// </summary>
        internal static string EscapeXMLStartElement(string strValue)
        {
            // Each Replace removes every occurrence. A name made only of removed characters, such
            // as "#", becomes empty, which WriteStartElement rejects with an exception.
            strValue = strValue.Replace("&", "");
            strValue = strValue.Replace("<", "");
            strValue = strValue.Replace(">", "");
            strValue = strValue.Replace("\"", "");
            strValue = strValue.Replace("'", "");

            strValue = strValue.Replace(" ", "");
            strValue = strValue.Replace("(", "");
            strValue = strValue.Replace(")", "");
            strValue = strValue.Replace("/", "");
            strValue = strValue.Replace("\\", "");
            strValue = strValue.Replace(",", "");
            strValue = strValue.Replace("#", "");

            return strValue;
        }

        /// <summary>
        /// Tells whether an order belongs to the shipment, using the same matching as the
        /// packing slip without a report view.
        /// </summary>
        private bool IsOrderInShipment(WorkOrder order, Shipment oShipment)
        {
            for (int k = 0; k < oShipment.WorkOrderGroups.Count; k++)
            {
                WorkOrderGroup workOrderGroup = oShipment.WorkOrderGroups[k];

                // Shipment number 0 is matched by line item against the group's work orders, and
                // any other number by group ID. The first match ends the search.
                if (oShipment.ShipmentNumber == 0)
                {
                    for (int l = 0; l < workOrderGroup.WorkOrders.Count; l++)
                    {
                        if (order.LineItemID == workOrderGroup.WorkOrders[l].LineItemID)
                            return true;
                    }
                }
                else if (order.WorkOrderGroupID == workOrderGroup.ID)
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Two nulls match, and a null never matches a string. Two strings match when equal after
        /// lowering case and trimming outer white space, so " Smith " and "SMITH" match. ToLower
        /// uses the current culture.
        /// </summary>
        private bool IsStringsMatch(string s1, string s2)
        {
            if (s1 == null && s2 == null)
                return true;

            if (s1 == null || s2 == null)
                return false;

            return (s1.ToLower().Trim() == s2.ToLower().Trim());
        }

        /// <summary>
        /// Builds one OrderFilter per given work order, with SplitFlag copied alongside. Split work
        /// orders are identified by WorkOrderID and others by LineItemID. Orders are loaded into
        /// oView only when at least one filter exists and both status and filter list are given;
        /// otherwise the view stays empty. oWorkOrderList must not be null, since its Count is read
        /// first.
        /// </summary>
        private void GetWorkOrdersforPackingSlip(IView oView, WorkOrderList oWorkOrderList, FilterList filterList, StatusSearch statusSearch, ArrayList ExistWorkOrders)
        {
            OrderFilterList oOFL = new OrderFilterList();
            for (int j = 0; j < oWorkOrderList.Count; j++)
            {
                WorkOrder workOrder = oWorkOrderList[j];
                OrderFilter oOF = new OrderFilter();

                oOF.SplitFlag = workOrder.SplitFlag;

                if (workOrder.SplitFlag)
                {
                    oOF.ItemID = workOrder.WorkOrderID.ToString();
                }
                else
                {
                    oOF.ItemID = workOrder.LineItemID.ToString();
                }
                oOFL.Add(oOF);
            }

            if (oOFL.Count > 0)
            {
                // The byte value is passed unchanged to GetOrdersWithStatus, together with the
                // existing work orders and the filters.
                Byte WorkOrderPrint = 1;

                if (statusSearch != null && filterList != null)
                {
                    m_oDataAccess.GetOrdersWithStatus(oView, statusSearch.Status, filterList, WorkOrderPrint, ExistWorkOrders, oOFL);
                }
            }

            oOFL = null;

        }

        /// <summary>
        /// Selects how GeneratePackingSlip finds its orders. Top loads them from the shipments'
        /// work order groups, and Bottom from the caller's work-order list and search settings.
        /// </summary>
        public enum PaperWorkLocation
        {
            Top = 0,
            Bottom = 1
        }
    }
}
