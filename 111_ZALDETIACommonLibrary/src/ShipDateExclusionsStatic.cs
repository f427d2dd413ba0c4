/*
 * Shared helpers for ship date exclusions: they turn an exclusion type into a localized display
 * label, create an empty message object of the class that belongs to a type, and build a table
 * from lead-time days to the line items that need that many days. The two switch methods cover the
 * same ten types and throw for any other value, including Unknown, so a new type needs a case in
 * both. Both loaders in ShipDateExclusionMessageList use the factory to rebuild messages from
 * stored type codes. The lead-time methods fill a sorted list supplied by the caller and never
 * clear it.
 */
using System;
using System.Collections;
using ZALDETIA.CommonLibrary.Quotation;
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    public static class ShipDateExclusionsStatic
    {
        /// <summary>
        /// Each listed type maps to one resource string and any other value throws, so the caller
        /// gets either a label or an exception.
        /// </summary>
        public static string GetShipDateExclusionTypeDisplayString(ShipDateExclusionTypes type)
        {
            string display = String.Empty;

            switch (type)
            {
                case ShipDateExclusionTypes.ClientShippingCalendar:
                    display = CommonLibraryResources.Strings.ClientShippingCalendarShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.PKLeadTime:
                    display = CommonLibraryResources.Strings.PKLeadTimeExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.ShippingExclusionDate:
                    display = CommonLibraryResources.Strings.MasterShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.InsufficientInventory:
                    display = CommonLibraryResources.Strings.InsufficientInventoryShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.LaborCapacityExceeded:
                    display = CommonLibraryResources.Strings.LaborCapacityExceededShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.UnitCapacityExceeded:
                    display = CommonLibraryResources.Strings.UnitCapacityExceededShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.MaxDaysFromToday:
                    display = CommonLibraryResources.Strings.MaxDaysFromTodayShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.MinDaysFromToday:
                    display = CommonLibraryResources.Strings.MinDaysFromTodayShipDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.InvalidAssemblyStartDates:
                    display = CommonLibraryResources.Strings.InvalidAssemblyStartDateExclusionMessageTypeDisplay;
                    break;
                case ShipDateExclusionTypes.ShippingCalendarGrid:
                    display = CommonLibraryResources.Strings.ShippingCalendarGridShipDateExclusionMessageDisplay;
                    break;
                default:
                    throw new Exception(CommonLibraryResources.Strings.InvalidShipDateExclusionType);                    
            }
            return display;
        }

        

        /// <summary>
        /// For the classes shown here, the parameterless constructor sets Type and leaves the data
        /// fields empty or zero until a Load method fills them.
        /// </summary>
        public static AShipDateExclusionMessage CreateShipDateExclusionMessage(ShipDateExclusionTypes type)
        {
            AShipDateExclusionMessage shipDateExclusion = null;

            switch (type)
            {
                case ShipDateExclusionTypes.ClientShippingCalendar:
                    shipDateExclusion = new ClientShipCalendarShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.PKLeadTime:
                    shipDateExclusion = new PKLeadTimeShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.ShippingExclusionDate:
                    shipDateExclusion = new MasterShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.InsufficientInventory:
                    shipDateExclusion = new InsufficientInventoryShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.LaborCapacityExceeded:
                    shipDateExclusion = new LaborCapacityExceededShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.UnitCapacityExceeded:
                    shipDateExclusion = new UnitCapacityExceededShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.MaxDaysFromToday:
                    shipDateExclusion = new MaxDaysFromTodayShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.MinDaysFromToday:
                    shipDateExclusion = new MinDaysFromTodayShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.InvalidAssemblyStartDates:
                    shipDateExclusion = new InvalidAssemblyStartDateShipDateExclusionMessage();
                    break;
                case ShipDateExclusionTypes.ShippingCalendarGrid:
                    shipDateExclusion = new ShippingCalendarGridShipDateExclusionMessage();
                    break;
                default:
                    throw new Exception(CommonLibraryResources.Strings.InvalidShipDateExclusionType);
            }
            
            return shipDateExclusion;
        }

        /// <summary>
        /// Each top-level line item of the master is added to the same table. The table is not
        /// cleared first, so calling this twice records each ID twice.
        /// </summary>
        public static void GetLeadTimeDaysToLineItems(clsLineItemMaster LIM, SortedList<int, List<Guid>> leadTimeDaysToLineItems)
        {
            foreach (clsLineItem lineItem in LIM.LineItems)
            {
                GetLeadTimeDaysToLineItem(lineItem, leadTimeDaysToLineItems);
            }
        }

        /// <summary>
        /// For a lead time of N days, the item's ID is added under every key from 0 to N inclusive.
        /// For example, a lead time of 3 puts the ID into the lists for 0, 1, 2 and 3, so the list
        /// at key d names every item whose lead time is at least d.
        /// </summary>
        public static void GetLeadTimeDaysToLineItem(clsLineItem lineItem, SortedList<int, List<Guid>> leadTimeDaysToLineItems)
        {
            // A canceled item is skipped together with all its sub-items.
            if(lineItem.Canceled == CanceledStatus.True)
                return;

            // The item itself is recorded only for a positive lead time; with zero or less,
            // nothing is added for it here.
            if (lineItem.LeadTime > 0)
            {
                for (int x = 0; x <= lineItem.LeadTime; x++)
                {
                    // SortedList keeps the day keys in ascending order, and a missing key gets a
                    // new list holding just this ID.
                    if (leadTimeDaysToLineItems.ContainsKey(x))
                        leadTimeDaysToLineItems[x].Add(lineItem.LineItemID);
                    else
                        leadTimeDaysToLineItems.Add(x, new List<Guid> { lineItem.LineItemID });
                }
            }

            // Sub-items are handled even when the parent has no lead time, and only one level
            // down. Unlike the parent, a sub-item with lead time 0 still gets an entry under key
            // 0, while one with a negative lead time gets none because the loop does not run.
            foreach (clsLineItem subLineItem in lineItem.LineItems)
            {
                for (int x = 0; x <= subLineItem.LeadTime; x++)
                {
                    if (leadTimeDaysToLineItems.ContainsKey(x))
                        leadTimeDaysToLineItems[x].Add(subLineItem.LineItemID);
                    else
                        leadTimeDaysToLineItems.Add(x, new List<Guid> { subLineItem.LineItemID });
                }
            }
        }
    }
}
