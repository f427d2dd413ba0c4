/*
 * Holds WorkOrder objects in an ArrayList and adds multi-key sorting, filtering, XML
 * round-tripping and cloning. Callers register comparers with AddSortColumn and filters with
 * AddFilter. SortMe and FilterMe then build and return new lists and leave this list's contents
 * unchanged, except that SortMe returns this list itself when no comparer is set. SortMe sorts a
 * clone by the last comparer and then regroups it by each earlier comparer in turn, so the first
 * comparer added is the primary key. Serialization passes the list's own properties to a
 * BaseSerialization instance made for the call, and writes or reads each WorkOrder under a
 * workorders element.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Xml;
using System.Reflection;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.IO;

using Microsoft.Win32;
using System.ComponentModel;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    /// <summary>
    /// A list of WorkOrders which can be sorted, filtered and serialized.
    /// </summary>
    public class WorkOrderList : System.Collections.ArrayList
    {
        /// <summary>
        /// All sorts are applied in order of the SortOrder list starting with the last sort to the first.
        /// </summary>
        private List<System.Collections.IComparer> alSortOrder;
        /// <summary>
        /// A list of "Filter" objects which will be applied in sequential order starting with the lowest index.
        /// </summary>
        private FilterList m_alFilters;
        
        /// <summary>
        /// Text exposed through Warning; nothing in this class reads or sets it.
        /// </summary>
        private string m_Warning = "";
        /// <summary>
        /// Stored and returned by DragNDropSuccess only; the constructor sets it to false.
        /// </summary>
        private bool m_bDragNDropSuccess;
        /// <summary>
        /// Created on demand by each serialization call and set back to null at its end, so no
        /// instance is kept between calls.
        /// </summary>
        private BaseSerialization m_oBaseSerialization;
        
        /// <summary>
        /// First reads the list's own properties from the XML. Only if that step reports success
        /// does it parse the same XML again, drop the current orders and load one WorkOrder per
        /// workorder node. If the first step fails, the existing orders stay in place.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            if (m_oBaseSerialization == null) {m_oBaseSerialization = new BaseSerialization(); }
            
            PropertyInfo[] aPIs = this.GetType().GetProperties();
            if (m_oBaseSerialization.LoadSerialization(sXML, this.GetType(), this, aPIs))
            {
                XmlDocument oXmlDoc = new XmlDocument();
                oXmlDoc.LoadXml(sXML);
                // The leading // lets the root sit anywhere in the document, but the nesting must
                // be workorderlist, then workorders, then workorder, which is the shape
                // GetSerialization writes.
                XmlNodeList oXNL = oXmlDoc.SelectNodes("//workorderlist/workorders/workorder");
                // The list is cleared only after LoadXml has parsed, so a parse exception leaves
                // the current orders in place; if no nodes are found, the list ends up empty.
                this.Clear();
                for (int i = 0; i < oXNL.Count; i++)
                {
                    XmlNode xn = oXNL[i];
                    WorkOrder wo = new WorkOrder();
                    // Each WorkOrder receives only its own node's markup and parses it on its own.
                    wo.LoadSerialization(xn.OuterXml);
                    this.Add(wo);
                }
                oXNL = null;
            }
            m_oBaseSerialization = null;
        }
        
        /// <summary>
        /// Writes a workorderlist element with a Version attribute and the list's properties. It
        /// then writes a workorders element with one child per order, in list order, as produced by
        /// WorkOrder.GetSerialization, and returns the XML gathered in the StringBuilder.
        /// </summary>
        public string GetSerialization()
        {
            if (m_oBaseSerialization == null) {m_oBaseSerialization = new BaseSerialization(); }
            
            System.Text.StringBuilder sBuilder = new System.Text.StringBuilder();
            XmlWriter oTextWriter = XmlWriter.Create(sBuilder, XmlSettingHelper.GetSettings()); 
            oTextWriter.WriteStartElement("workorderlist");
            oTextWriter.WriteAttributeString("Version", m_oBaseSerialization.Version.ToString());
            
            PropertyInfo[] aPIs = this.GetType().GetProperties();
            m_oBaseSerialization.GetSerialization(oTextWriter, this.GetType(), this, aPIs);
            
            oTextWriter.WriteStartElement("workorders");
            // The foreach casts each element to WorkOrder, so any other object added through the
            // base ArrayList throws here.
            foreach (WorkOrder wo in this)
            {
                wo.GetSerialization(oTextWriter);
            }
            oTextWriter.WriteEndElement();  //workorders
            oTextWriter.WriteEndElement();  //wolist
            // Flush and Close must run before sBuilder is read, or buffered output would be
            // missing from the returned string.
            oTextWriter.Flush();
            oTextWriter.Close();
            
            m_oBaseSerialization = null;
            return sBuilder.ToString();
        }
        
        
        
        
        /// <summary>
        /// Constructor
        /// </summary>
        public WorkOrderList() : base()
        {
            // Both lists start empty here, so SortOrderCount and FilterCount can be read on a new
            // instance.
            this.alSortOrder = new List<System.Collections.IComparer>(); 
            m_alFilters = new FilterList();
            this.m_bDragNDropSuccess = false;
        }
        
        /// <summary>
        /// A strongly-typed Indexer
        /// </summary>
        [Serialization(false)]
        public new WorkOrder this[int indexin]
        {
            get
            {
                // The cast throws InvalidCastException if the slot holds something other than a
                // WorkOrder; a bad index throws ArgumentOutOfRangeException from ArrayList.
                return (WorkOrder)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }
        
        public string Warning
        {
           get
           {
             return m_Warning;
           }
           set
           {
             m_Warning = value;
           }
        }

        public bool DragNDropSuccess
        {
            get
            {
                return m_bDragNDropSuccess;
            }
            set
            {
                m_bDragNDropSuccess = value;
            }
        }

        /// <summary>
        /// Clones every order into a new list. Sort columns, filters, Warning and the drag-and-drop
        /// flag are not carried over, so the copy starts with no sort order and no filters.
        /// </summary>
        public WorkOrderList CloneMe()
        {
            WorkOrderList SortMe = new WorkOrderList();
            SortMe.alSortOrder = new List<System.Collections.IComparer>();
            foreach(WorkOrder oOrder in this)
            {
                SortMe.Add(oOrder.CloneMe());
            }
            
            return SortMe;
        }
        
        /// <summary>
        /// This method initializes the SortOrder ArrayList.
        /// </summary>
        private void InitializeSortOrder()
        {
            this.alSortOrder = new List<System.Collections.IComparer>();
        }
        
        /// <summary>
        /// This method clears the sort order.
        /// </summary>
        public void ClearSortOrder()
        {
            // Rebuilds the list when it is null so that Clear never runs on null.
            if(alSortOrder == null)
            {
                this.InitializeSortOrder();
            }            
            
            alSortOrder.Clear();                        
        }  
        
        /// <summary>
        /// This method clears the filters.
        /// </summary>
        public void ClearFilters()
        {
            // Removes every filter; the sort columns are not touched.
            this.m_alFilters.Clear();                        
        }        

        /// <summary>
        /// This method adds a sort column by adding a System.Collections.IComparer object instance.
        /// </summary>
        /// <param name="oIC"></param>
        public void AddSortColumn(System.Collections.IComparer oIC)
        {
            if(this.alSortOrder == null)
            {
                this.InitializeSortOrder();
            }
            // Appending makes the new comparer the lowest-priority key, because SortMe treats the
            // first entry as primary. Adding a date comparer and then a name comparer sorts by
            // date and uses name to break ties.
            this.alSortOrder.Add(oIC);            
        }
        
        /// <summary>
        /// This method adds the "Filter" to the FilterList object.
        /// </summary>
        /// <param name="filter">The new filter to be added to the Filter Chain.</param>
        public void AddFilter(Filter filter)
        {
            // Filters run in the order added, each on the result of the one before.
            this.m_alFilters.Add(filter);                        

        }
        
        /// <summary>
        /// This method removes an existing SortColumn when passed a System.Collections.IComparer object that's contained in the
        /// SortOrder ArrayList.
        /// </summary>
        /// <param name="oIC"></param>
        /// <returns></returns>
        public bool RemoveSortColumn(System.Collections.IComparer oIC)
        {
            bool bRS = false;
            
            if(this.alSortOrder == null)
            {
                this.InitializeSortOrder();
            }
            
            // Contains and Remove compare with Equals, and Remove drops only the first equal
            // entry, so a comparer added twice needs two calls.
            if(alSortOrder.Contains(oIC))
            {
                alSortOrder.Remove(oIC);
                bRS = true;            
            }            
            
            return bRS;            
        }

        /// <summary>
        /// This method removes an existing FilterType when passed a "Filter" object that's contained in the
        /// FilterArray ArrayList.
        /// </summary>
        /// <param name="filter"></param>
        /// <returns></returns>
        public bool RemoveFilter(Filter filter)
        {
            bool bRS = false;
            // Removes only the first equal filter and returns false when none is present.
            if(m_alFilters.Contains(filter))
            {
                m_alFilters.Remove(filter);
                bRS = true;
            }                        
            return bRS;            
        }
        
        /// <summary>
        /// Gets the number of SortOrder parameters specified for this WorkOrderList instance.
        /// </summary>
        [Serialization(false)]
        public int SortOrderCount
        {
            get
            {
                // Counts comparers, duplicates included.
                return alSortOrder.Count;
            }
        }
        
        /// <summary>
        /// Gets the number of Filters specified for this WorkOrderList instance.
        /// </summary>
        [Serialization(false)]
        public int FilterCount
        {
            get
            {
                return m_alFilters.Count;
            }
        }
        
        /// <summary>
        /// This method takes the list of WorkOrders and sorts them according to the SortOrder list
        /// </summary>
        /// <returns></returns>
        public WorkOrderList SortMe()
        {
            // With no comparers this same list is returned, not a copy, so changes to the result
            // also change this list.
            if(alSortOrder == null || alSortOrder.Count == 0)
            {
                return this; //This object's default sort order is intended to remain persistent; it's calling WorkOrderList's responsibility to clear the SortOrder.    
            }

            System.Collections.IComparer oIC;
            // Working on a clone leaves this list's order and objects untouched; the result holds
            // copies of the orders.
            WorkOrderList oSorted = this.CloneMe();
            
            // Get the last one
            oIC = alSortOrder[alSortOrder.Count - 1];
            
            // This does the initial sort
            oSorted.Sort(oIC);
            
            
            // From there, we work forward
            for(int i = this.alSortOrder.Count - 2; i >= 0; i--)
            {
                // For each earlier comparer i, the previous result is redistributed. A fresh copy
                // is sorted by comparer i, and for each position in it the scan takes the first
                // unused order in the previous result whose key for comparer i is equal. Orders
                // with equal keys therefore keep the order the later comparers gave them. Example
                // with keys (ship, date) and orders A(X,2), B(Y,1), C(X,1): sorting by date may
                // give C,B,A; ship order is X,X,Y; the two X slots take C then A, and the Y slot
                // takes B, giving C,A,B.
                WorkOrderList sortedList = oSorted;
                oSorted = new WorkOrderList();
                // Only the key sequence of this copy is used; the orders placed into oSorted
                // always come from sortedList.
                WorkOrderList presortedList = this.CloneMe();
                
                // From here on, oIC is comparer i, and the branch tests below compare keys on it.
                oIC = alSortOrder[i];
                presortedList.Sort(oIC);
                
                for(int q = 0; q < presortedList.Count; q++)
                {
                    bool bMatch = false;
                    WorkOrder oPreSortedOrder = presortedList[q];
                    // The loop runs to Count inclusive. When a match is found at index b, the next
                    // pass takes sortedList[b], so a match on the last element is still picked up
                    // before the end-of-list branch runs.
                    for(int b = 0; b <= sortedList.Count; b++)
                    {
                        // We found the match, so break out.
                        if(bMatch)
                        {
                            // Removing the matched order from sortedList means each order is
                            // placed exactly once, so the result has the same count as the input.
                            oSorted.Add(sortedList[b - 1]);
                            sortedList.Remove(sortedList[b-1]);
                            break;
                        }
                        
                        // If the bMatch is FALSE at the end of the list
                        // The definition of the array must've changed during processing
                        // so just stick the top of the list onto the sorted list and remove it
                        if(b == sortedList.Count)
                        {
                            // When no remaining order in sortedList has an equal key, the first
                            // remaining one is taken so that every position is filled.
                            oSorted.Add(sortedList[0]);
                            sortedList.Remove(sortedList[0]);
                            break;
                        }
                        
                        WorkOrder oSortedOrder = sortedList[b];
                        // Each branch below only decides whether the two orders have equal keys
                        // for comparer i; presortedList.Sort has already applied that comparer's
                        // own ordering.
                        if(oIC is WorkOrder.clsSortByBomItem || oIC is WorkOrder.clsSortByBomItemDesc)
                        {
                            // BOM comparers carry a list of BOM names; the key is the value of the
                            // first BOM entry in each order whose name is in that list.
                            bool bBomComparsionComplete = false;
                            System.Collections.ArrayList alBomNames = new System.Collections.ArrayList();
                            if(oIC is WorkOrder.clsSortByBomItem)
                            {
                                alBomNames = ((WorkOrder.clsSortByBomItem)oIC).BomName;
                            }
                            else
                            {
                                alBomNames = ((WorkOrder.clsSortByBomItemDesc)oIC).BomName;
                            }
                            
                            foreach(BOMItem sortedItem in oSortedOrder.BOM)
                            {                            
                                if(alBomNames.Contains(sortedItem.BOMName))
                                {
                                    foreach(BOMItem preSortedItem in oPreSortedOrder.BOM)
                                    {
                                        if(alBomNames.Contains(preSortedItem.BOMName))
                                        {
                                            // Only the first listed entry on each side is
                                            // compared. If either order has no listed entry,
                                            // bMatch stays false for this pair.
                                            bMatch = (sortedItem.BOMValue == preSortedItem.BOMValue);
                                            bBomComparsionComplete = true;
                                            break;
                                        }
                                    }                            
                                }
                                
                                if(bBomComparsionComplete)
                                {
                                    break;
                                }
                            }
                        }
                        else if(oIC is WorkOrder.clsSortByMultilevelBomInstruction || oIC is WorkOrder.clsSortByMultilevelBomInstructionDesc)
                        {
                            // Two orders without a multilevel BOM count as equal; if only one of
                            // them has one, they count as different.
                            if(oSortedOrder.MultiLevelBom == null && oPreSortedOrder.MultiLevelBom == null)
                            {
                                bMatch = true;
                            }
                            else if(oSortedOrder.MultiLevelBom == null ||  oPreSortedOrder.MultiLevelBom == null)
                            {
                                bMatch = false;
                            }
                            else
                            {
                                bool bMultiLevelInstructionMatchingComplete = false;
                                System.Collections.ArrayList alInstructions = new System.Collections.ArrayList();
                                if(oIC is WorkOrder.clsSortByMultilevelBomInstruction)
                                {
                                    alInstructions = ((WorkOrder.clsSortByMultilevelBomInstruction)oIC).Arguments;
                                }
                                else
                                {
                                    alInstructions = ((WorkOrder.clsSortByMultilevelBomInstructionDesc)oIC).Arguments;
                                }

                                foreach(MultilevelBomInstruction sortedInstruction in oSortedOrder.MultiLevelBom.Instructions)
                                {     
                                    if(alInstructions.Contains(sortedInstruction.Name))
                                    {
                                        foreach(MultilevelBomInstruction preSortedInstruction in oPreSortedOrder.MultiLevelBom.Instructions)
                                        {                            
                                            if(alInstructions.Contains(preSortedInstruction.Name))
                                            {
                                                // As with BOM entries, the first instruction on each
                                                // side whose name is in the comparer's Arguments
                                                // decides the match, by comparing Value.
                                                bMatch = (sortedInstruction.Value == preSortedInstruction.Value);
                                                bMultiLevelInstructionMatchingComplete = true;
                                                break;
                                            }
                                        }
                                    }
                                    if(bMultiLevelInstructionMatchingComplete)
                                    {
                                        break;
                                    }
                                }                            
                            }
                        }
                        else if(oIC is WorkOrder.clsSortByBillName || oIC is WorkOrder.clsSortByBillNameDesc)
                        {
                            bMatch = oSortedOrder.BillName == oPreSortedOrder.BillName;
                        }            
                        else if(oIC is WorkOrder.clsSortByBillState || oIC is WorkOrder.clsSortByBillStateDesc)
                        {
                            bMatch = oSortedOrder.BillState == oPreSortedOrder.BillState;
                        }            
                        else if(oIC is WorkOrder.clsSortByShipName || oIC is WorkOrder.clsSortByShipNameDesc)
                        {
                            bMatch = oSortedOrder.ShipName == oPreSortedOrder.ShipName;
                        }
                        else if(oIC is WorkOrder.clsSortByShipState || oIC is WorkOrder.clsSortByShipStateDesc)
                        {
                            bMatch = oSortedOrder.ShipState == oPreSortedOrder.ShipState;
                        }
                        else if(oIC is WorkOrder.clsSortByMultilevelBomName || oIC is WorkOrder.clsSortByMultilevelBomNameDesc)
                        {
                            bMatch = oSortedOrder.MultiLevelBom.Name == oPreSortedOrder.MultiLevelBom.Name;
                        }
                        else if(oIC is WorkOrder.clsSortByMultilevelBomType || oIC is WorkOrder.clsSortByMultilevelBomTypeDesc)
                        {
                            bMatch = oSortedOrder.MultiLevelBom.BomAssemblyType == oPreSortedOrder.MultiLevelBom.BomAssemblyType;
                        }
                        else if(oIC is WorkOrder.clsSortBySelected || oIC is WorkOrder.clsSortBySelectedDesc)
                        {
                            bMatch = oSortedOrder.Checked == oPreSortedOrder.Checked;
                        }
                        else if(oIC is WorkOrder.clsSortByCategory || oIC is WorkOrder.clsSortByCategoryDesc)
                        {
                            bMatch = oSortedOrder.Category == oPreSortedOrder.Category;
                        }
                        else if(oIC is WorkOrder.clsSortByItemNumber || oIC is WorkOrder.clsSortByItemNumberDesc)
                        {
                            bMatch = oSortedOrder.ItemNumber == oPreSortedOrder.ItemNumber;
                        }
                        else if(oIC is WorkOrder.clsSortByManufactureLeadtime || oIC is WorkOrder.clsSortByManufactureLeadtimeDesc)
                        {
                            bMatch = oSortedOrder.ManufacturerLeadtime == oPreSortedOrder.ManufacturerLeadtime;
                        }
                        else if(oIC is WorkOrder.clsSortByOrderByDate || oIC is WorkOrder.clsSortByOrderByDateDesc)
                        {
                            bMatch = oSortedOrder.OrderByDate == oPreSortedOrder.OrderByDate;
                        }
                        else if(oIC is WorkOrder.clsSortByPurchaseLeadtime || oIC is WorkOrder.clsSortByPurchaseLeadtimeDesc)
                        {
                            bMatch = oSortedOrder.ProcurementLeadtime == oPreSortedOrder.ProcurementLeadtime;
                        }
                        else if(oIC is WorkOrder.clsSortByPurchaseStatus || oIC is WorkOrder.clsSortByPurchaseStatusDesc)
                        {
                            bMatch = oSortedOrder.CurrentPurchaseStatus == oPreSortedOrder.CurrentPurchaseStatus;
                        }
                        else if(oIC is WorkOrder.clsSortByQuoteNumber || oIC is WorkOrder.clsSortByQuoteNumberDesc)
                        {
                            bMatch = oSortedOrder.QuoteNumber == oPreSortedOrder.QuoteNumber;
                        }
                        else if(oIC is WorkOrder.clsSortByRequestDate || oIC is WorkOrder.clsSortByRequestDateDesc)
                        {
                            bMatch = oSortedOrder.RequestDate == oPreSortedOrder.RequestDate;
                        }
                        else if(oIC is WorkOrder.clsSortBySalesOrderNumber || oIC is WorkOrder.clsSortBySalesOrderNumberDesc)
                        {
                            bMatch = oSortedOrder.SalesOrderNumber == oPreSortedOrder.SalesOrderNumber;
                        }
                        else if(oIC is WorkOrder.clsSortBySalesOrderNumberThenLineNumber)
                        {
                            // Both sales-order number and line number must agree, matching this
                            // comparer's two-part key.
                            bMatch = oSortedOrder.SalesOrderNumber == oPreSortedOrder.SalesOrderNumber && oSortedOrder.LineNumber == oPreSortedOrder.LineNumber;
                        }
                        else if(oIC is WorkOrder.clsSortByScheduledStatus || oIC is WorkOrder.clsSortByScheduledStatusDesc)
                        {
                            bMatch = oSortedOrder.CurrentScheduledStatus == oPreSortedOrder.CurrentScheduledStatus;
                        }
                        else if(oIC is WorkOrder.clsSortByShipDate || oIC is WorkOrder.clsSortByShipDateDesc)
                        {
                            bMatch = oSortedOrder.ShipDate == oPreSortedOrder.ShipDate;
                        }
                        else if(oIC is WorkOrder.clsSortByPlanShipDate || oIC is WorkOrder.clsSortByPlanShipDateDesc)
                        {
                            bMatch = oSortedOrder.PlanShipDate == oPreSortedOrder.PlanShipDate;
                        }
                        else if(oIC is WorkOrder.clsSortByShippingBranch || oIC is WorkOrder.clsSortByShippingBranchDesc)
                        {
                            bMatch = oSortedOrder.ShippingBranch == oPreSortedOrder.ShippingBranch;
                        }
                        else if(oIC is WorkOrder.clsSortByStartByDate || oIC is WorkOrder.clsSortByStartByDateDesc)
                        {
                            bMatch = oSortedOrder.StartByDate == oPreSortedOrder.StartByDate;
                        }
                        else if(oIC is WorkOrder.clsSortByWorkOrderNumber || oIC is WorkOrder.clsSortByWorkOrderNumberDesc)
                        {
                            bMatch = oSortedOrder.WorkOrderNumber == oPreSortedOrder.WorkOrderNumber;
                        }
                        else if(oIC is WorkOrder.clsSortByShippingName || oIC is WorkOrder.clsSortByShippingNameDesc)
                        {
                            bMatch = oSortedOrder.ShippingName == oPreSortedOrder.ShippingName;
                        }
                        else if(oIC is WorkOrder.clsSortByShippingZone || oIC is WorkOrder.clsSortByShippingZoneDesc)
                        {
                            bMatch = oSortedOrder.ShippingZone == oPreSortedOrder.ShippingZone;
                        }
                        else if(oIC is WorkOrder.clsSortByShippingIntegrationID || oIC is WorkOrder.clsSortByShippingIntegrationIDDesc)
                        {
                            bMatch = oSortedOrder.ShippingIntegrationID == oPreSortedOrder.ShippingIntegrationID;
                        }
                        else if(oIC is WorkOrder.clsSortByShippingState || oIC is WorkOrder.clsSortByShippingStateDesc)
                        {
                            bMatch = oSortedOrder.ShippingState == oPreSortedOrder.ShippingState;
                        }
                        else if(oIC is WorkOrder.clsSortByLineNumber || oIC is WorkOrder.clsSortByLineNumberDesc)
                        {
                            bMatch = oSortedOrder.LineNumber == oPreSortedOrder.LineNumber;
                        }
                        else if(oIC is WorkOrder.clsSortByConfiguratorType || oIC is WorkOrder.clsSortByConfiguratorTypeDesc)
                        {
                            bMatch = oSortedOrder.ConfiguratorType == oPreSortedOrder.ConfiguratorType;
                        }
                        else if(oIC is WorkOrder.clsSortByRunName || oIC is WorkOrder.clsSortByRunNameDesc)
                        {
                            bMatch = oSortedOrder.RunName == oPreSortedOrder.RunName;
                        }
                        else if(oIC is WorkOrder.clsSortByPKVersion || oIC is WorkOrder.clsSortByPKVersionDesc)
                        {
                            bMatch = oSortedOrder.PKVersion == oPreSortedOrder.PKVersion;
                        }
                        else if(oIC is WorkOrder.clsSortByDropNumber || oIC is WorkOrder.clsSortByDropNumberDesc)
                        {
                            bMatch = oSortedOrder.DropNumber == oPreSortedOrder.DropNumber;
                        }
                        else if(oIC is ObjectComparer)
                        {
                            // For a generic comparer, the named property is read by reflection
                            // from both orders and compared with ZALDETIAComparer using the
                            // comparer's property type; a result of 0 counts as equal.
                            string propertyName = ((ObjectComparer)oIC).PropertyName;
                            Type propertyType = ((ObjectComparer)oIC).PropertyType;
                            
                            object sortedObject = oSortedOrder.GetType().GetProperty(propertyName).GetValue(oSortedOrder, null);
                            object preSortedObject = oPreSortedOrder.GetType().GetProperty(propertyName).GetValue(oPreSortedOrder, null);
                            bMatch = (ZALDETIAComparer.Compare(sortedObject, preSortedObject, propertyType) == 0);
                        }
                        else
                        {
                            // Any comparer type not handled above stops the sort with this
                            // exception, so a new comparer class also needs a branch in this
                            // chain.
                            throw new Exception("Exception occurred while trying to sort WorkOrders.  Unknown sort type found in WorkCenterList.Sort(): " + oIC.GetType().ToString());
                        }
                        
                        
                    }
                }
                
                // Cleanup
                sortedList = null;
                presortedList = null;
            }

            // This is the list built by the last pass, for comparer 0; with a single comparer it
            // is the sorted clone.
            return oSorted;
        }
        
        /// <summary>
        /// Passes the orders through each filter in turn, each filter seeing only what the one
        /// before it kept. The orders returned are the same objects as in this list, not clones.
        /// </summary>
        public WorkOrderList FilterMe()
        {
            WorkOrderList filteredOrders = this;
            WorkOrderList tmpOrders = new WorkOrderList();
            for(int i=0; i < this.m_alFilters.Count; i++)
            {
                Filter filter = this.m_alFilters[i];
                tmpOrders = FilterBy(filteredOrders, filter);    
                filteredOrders = tmpOrders;
            }

            return tmpOrders;
        }
        
        /// <summary>
        /// Builds a new list of the orders that pass one filter, keeping their relative order.
        /// </summary>
        private WorkOrderList FilterBy(WorkOrderList orders, Filter filter)
        {
            WorkOrderList al = new WorkOrderList();
            FilterType filterType = filter.Type;
            for(int i=0; i < orders.Count; i++)
            {
                WorkOrder order = (WorkOrder)orders[i];
                // A filter type with no case here keeps no orders.
                switch(filterType)
                {
                    case FilterType.Customer:
                        // Customer filter: a case-insensitive substring test against the trimmed
                        // ShippingName, so "north" keeps an order shipped to " North Yard ".
                        // Filter.Value must be a string, or the cast throws.
                        string customerValue = ((string)filter.Value).Trim().ToUpper();
                        if(order.ShippingName.Trim().ToUpper().IndexOf(customerValue) >=0)
                        {
                            al.Add(order);
                        }    
                        break;
                    case FilterType.ShipZone:
                        // ShipZone filter: a case-insensitive exact match after trimming both
                        // sides, tested against ShippingZone2 rather than ShippingZone.
                        string shipZone = ((string)filter.Value);
                        if(order.ShippingZone2.Trim().ToUpper() == shipZone.Trim().ToUpper())
                        {
                            al.Add(order);
                        }    
                        break;                    
                }       
            }    

            return al;    
        }

        /// <summary>
        /// Returns one ID per order in list order, duplicates included; an empty list yields an
        /// empty ID list.
        /// </summary>
        public List<int> GetWorkOrderIDs()
        {
            List<int> workOrderIds = new List<int>();
            foreach(WorkOrder w in this)
            {
                workOrderIds.Add(w.WorkOrderID);
            }

            return workOrderIds;
        }
    }

}
