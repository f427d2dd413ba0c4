/*
 * Walks a quote's tree depth-first, from the quotation through its line item masters and line
 * items into each item's nested child items. The Has methods stop at the first match and return
 * true, and return false only after the whole tree is searched. SetMangedAccessories on a quote
 * works master by master: it first copies the manufacturer date and packaging flags from the
 * matching quote accessory onto managed accessory items, then stamps the quote ship date onto
 * PK-generated items that carry no accessory codes. The last three methods act only on the quote's
 * own accessory list, and the two Clear methods also mark it dirty.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public static class ManagedAccessoryHelpers
    {
        /// <summary>
        /// Returns whether a quote contains a Managed Accessory of a certain type
        /// </summary>
        /// <param name="Quote">Quote to be checked for</param>
        /// <param name="Types">List of types to search for</param>
        public static bool HasManagedAccessoryOfType(clsQuotation Quote, List<ManagedAccessory> Types)
        {
            foreach (clsLineItemMaster oLIM in Quote.LineItemMasters)
            {
                if (HasManagedAccessoryOfType(oLIM, Types))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Returns whether a LineItemMaster contains a Managed Accessory of a certain type
        /// </summary>
        /// <param name="LineItemMaster">LineItemMaster to be checked for</param>
        /// <param name="Types">List of types to search for</param>
        public static bool HasManagedAccessoryOfType(clsLineItemMaster LineItemMaster, List<ManagedAccessory> Types)
        {
            foreach (clsLineItem Item in LineItemMaster.LineItems)
            {
                if (HasManagedAccessoryOfType(Item, Types))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Returns whether a LineItem is a MA and contains an allowable managed accessory of a given type
        /// </summary>
        /// <param name="LineItem">LineItemMaster to be checked for</param>
        /// <param name="Types">List of types to search for</param>
        public static bool HasManagedAccessoryOfType(clsLineItem LineItem, List<ManagedAccessory> Types)
        {
            // The information list takes precedence: when it has any entries, the plain code list
            // is never checked, even if it holds a matching code.
            if (LineItem.ManagedAccessoryInformationList != null && LineItem.ManagedAccessoryInformationList.Count > 0)
            {
                foreach (LineItemManagedAccessoryInformation MASubItem in LineItem.ManagedAccessoryInformationList)
                {
                    String strMASubItemCode = MASubItem.ManagedAccessoryCode;
                    foreach (ManagedAccessory Type in Types)
                    {
                        if (strMASubItemCode == Type.Code)
                        {
                            return true;
                        }
                    }
                }
            }
            else if (LineItem.ManagedAccessoryCodeList != null && LineItem.ManagedAccessoryCodeList.Count > 0)
            {
                foreach (string MACode in LineItem.ManagedAccessoryCodeList)
                {
                    foreach (ManagedAccessory Type in Types)
                    {
                        if (MACode == Type.Code)
                        {
                            return true;
                        }
                    }
                }
            }

            // Children are searched even when this item has accessory data, so a match anywhere
            // below it still counts.
            foreach (clsLineItem Item in LineItem.LineItems)
            {
                if (HasManagedAccessoryOfType(Item, Types))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasAccessoryManaged(clsQuotation Quote)
        {
            foreach (clsLineItemMaster oLIM in Quote.LineItemMasters)
            {
                if (HasAccessoryManaged(oLIM))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasAccessoryManaged(clsLineItemMaster LineItemMaster)
        {
            foreach (clsLineItem Item in LineItemMaster.LineItems)
            {
                if (HasAccessoryManaged(Item))
                {
                    return true;
                }
            }
            return false;
        }

        public static bool HasAccessoryManaged(clsLineItem LineItem)
        {
            // Only the IsManagedAccessory flag is tested here; the accessory codes and the quote's
            // accessory list play no part.
            if (LineItem.IsManagedAccessory)
            {
                return true;
            }
            foreach (clsLineItem Item in LineItem.LineItems)
            {
                if (HasAccessoryManaged(Item))
                {
                    return true;
                }
            }
            return false;
        }

        public static void SetMangedAccessories(clsQuotation Quote)
        {
            // Computed once for the whole quote; ship dates below are still applied to every
            // master even when the quote has no accessories.
            Boolean MAExists = Convert.ToBoolean(Quote.ManagedAccessories.Count > 0);

            foreach (clsLineItemMaster oLIM in Quote.LineItemMasters)
            {
                if (MAExists)
                {
                    SetMangedAccessories(oLIM, Quote.ManagedAccessories, Quote);
                }

                // Both flags are passed as false, so PK-generated items without accessory codes
                // get the quote ship date and have PackageSeparate and LockOutServiceFlag cleared.
                SetShipDateForLineItem(oLIM, Quote.ShipDate, false, false);
            }
        }

        public static void SetMangedAccessories(clsLineItemMaster LineItemMaster, List<ManagedAccessory> QuoteManagedAccessories, clsQuotation Quote)
        {
            // With an empty accessory list nothing is touched, including child items, so this
            // overload does no work for such callers.
            if (!(QuoteManagedAccessories.Count <= 0))
            {
                foreach (clsLineItem Item in LineItemMaster.LineItems)
                {
                    SetMangedAccessories(Item, QuoteManagedAccessories, Quote);
                }
            }
        }
        /// <summary>
        /// Fans the ship-date pass out to each top-level line item; the item overload handles
        /// recursion.
        /// </summary>
        private static void SetShipDateForLineItem(clsLineItemMaster LineItemMaster, DateTime oDate, bool PackageSeparate, bool LockOutServiceFlag)
        {
            foreach (clsLineItem Item in LineItemMaster.LineItems)
            {
                SetShipDateForLineItem(Item, oDate, PackageSeparate, LockOutServiceFlag);
            }
        }
        public static void SetMangedAccessories(clsLineItem LineItem, List<ManagedAccessory> QuoteManagedAccessories, clsQuotation Quote)
        {

            // Only the first entry's code is looked up; with entries [A, B] and a quote holding
            // only B, this item is left unchanged.
            if ((LineItem.IsManagedAccessory) && (LineItem.ManagedAccessoryInformationList.Count > 0))
            {
                // Find returns the first quote accessory whose code matches, or null when none
                // does.
                ManagedAccessory hittor = QuoteManagedAccessories.Find(delegate (ManagedAccessory oThisMA) { return oThisMA.Code == LineItem.ManagedAccessoryInformationList[0].ManagedAccessoryCode; });

                if (hittor != null)
                {
                    // On the information-list path all three values come from the quote accessory,
                    // unlike the code-list path below.
                    LineItem.ShipDate = hittor.ManufacturerDate;
                    LineItem.PackageSeparate = hittor.PackageSeparate;
                    LineItem.LockOutServiceFlag = hittor.LockOutServiceFlag;
                }
            }
            else if ((LineItem.IsManagedAccessory) && (LineItem.ManagedAccessoryCodeList.Count > 0))
            {
                ManagedAccessory hittor = QuoteManagedAccessories.Find(delegate (ManagedAccessory oThisMA) { return oThisMA.Code == LineItem.ManagedAccessoryCodeList[0]; });

                if (hittor != null)
                {
                    LineItem.ShipDate = hittor.ManufacturerDate;
                    LineItem.PackageSeparate = false; //managed accessories do no get PackageDetailsTheSame set at all
                    LineItem.LockOutServiceFlag = false; //managed accessories do no get PackageDetailsTheSame set at all
                }
            }

            // Recursion continues whether or not this item matched, so nested accessories are set
            // too.
            foreach (clsLineItem Item in LineItem.LineItems)
            {
                SetMangedAccessories(Item, QuoteManagedAccessories, Quote);
            }
        }


        /// <summary>
        /// IsDirty is only ever set to true, never reset, so a caller can start it at false and
        /// pass it through many calls to learn whether any item matched.
        /// </summary>
        public static void SetManagedAccessoryDirtyFlag(clsLineItem LineItem, String Code, ref Boolean IsDirty)
        {

            foreach (String LICode in LineItem.ManagedAccessoryCodeList)
            {
                // Deleted items and items with a non-zero Canceled value are skipped even when
                // their code matches.
                if ((!LineItem.Deleted) && (LineItem.Canceled == 0) && (LICode == Code))
                {
                    LineItem.AccIsDirty = true;
                    IsDirty = true;
                    // One match is enough to flag this item; its child items are still visited
                    // below.
                    break;
                }
            }

            foreach (clsLineItem Item in LineItem.LineItems)
            {
                SetManagedAccessoryDirtyFlag(Item, Code, ref IsDirty);
            }
        }

        private static void SetShipDateForLineItem(clsLineItem LineItem, DateTime oDate, bool PackageSeparate, bool LockOutServiceFlag)
        {
            // Only PK-generated items take the quote-level date; others keep whatever they already
            // have.
            if (LineItem.IsPKGenerated)
            {
                // A managed accessory item with at least one code in either list is skipped,
                // keeping the date the accessory pass gave it; a managed accessory item with both
                // lists empty is treated like an ordinary item.
                if (!LineItem.IsManagedAccessory || ((LineItem.ManagedAccessoryCodeList.Count == 0) && (LineItem.ManagedAccessoryInformationList.Count == 0)))
                {
                    LineItem.ShipDate = oDate;
                    LineItem.PackageSeparate = PackageSeparate;
                    LineItem.LockOutServiceFlag = LockOutServiceFlag;
                }
            }

            foreach (clsLineItem Item in LineItem.LineItems)
            {
                SetShipDateForLineItem(Item, oDate, PackageSeparate, LockOutServiceFlag);
            }
        }

        public static Boolean HasDeliveryDates(clsQuotation Quote)
        {
            foreach (ManagedAccessory MA in Quote.ManagedAccessories)
            {
                // DateTime.MinValue marks an unset customer date; a quote with no accessories
                // returns true.
                if (MA.CustomerDate == DateTime.MinValue)
                {
                    return false;
                }
            }

            return true;
        }

        public static void ClearDeliveryDates(clsQuotation Quote)
        {
            foreach (ManagedAccessory MA in Quote.ManagedAccessories)
            {
                MA.CustomerDate = DateTime.MinValue;
            }

            // The dirty flag is set even when the list is empty and nothing changed.
            Quote.ManagedAccessoriesDirty = true;
        }

        public static void ClearManufacturingDates(clsQuotation Quote)
        {
            foreach (ManagedAccessory MA in Quote.ManagedAccessories)
            {
                MA.ManufacturerDate = DateTime.MinValue;
            }

            Quote.ManagedAccessoriesDirty = true;
        }
    }


}
