/*
 * Builds VendorDiscount objects, with their VendorDiscountFilter list and related item master IDs,
 * from ADO.NET data. Three CreateDiscountFromDataRow overloads chain together. The first passes no
 * parts groups, the second picks the filter rows for the discount's template from a whole filter
 * table with DataTable.Select, and the third does the mapping. Columns that may be absent are
 * checked with Columns.Contains before reading, and the rest are read directly, so those must
 * exist. Enum values are read with Convert.ToByte and then cast, and filter parts groups are
 * resolved by ID against a caller-supplied list.
 */
using System.Collections.Generic;
using System;
using System.Data;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public static class VendorDiscountLib
    {

        /// <summary>
        /// Overload for callers without parts groups, so filters built through it never get a
        /// PurchasedPartsGroupFilter.
        /// </summary>
        public static VendorDiscount CreateDiscountFromDataRow(DataRow row, DataTable filters, DataTable relatedItemMasterIDs)
        {
            return VendorDiscountLib.CreateDiscountFromDataRow(row, filters, relatedItemMasterIDs, null);
        }


        /// <summary>
        /// Reads the template ID, using 0 when the column is absent or DBNull, and selects the
        /// filter rows whose VendorDiscountTemplateID equals it. For template 7 the expression is
        /// "VendorDiscountTemplateID = 7". A filters table without that column makes Select throw.
        /// </summary>
        public static VendorDiscount CreateDiscountFromDataRow(DataRow row, DataTable filters, DataTable relatedItemMasterIDs, List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            int vendorDiscountTemplateID = 0;

            if (row.Table.Columns.Contains("VendorDiscountTemplateID") && row["VendorDiscountTemplateID"] != DBNull.Value)
            {
                vendorDiscountTemplateID = Convert.ToInt32(row["VendorDiscountTemplateID"]);
            }

            return VendorDiscountLib.CreateDiscountFromDataRow(row, filters.Select("VendorDiscountTemplateID = " + vendorDiscountTemplateID.ToString()), relatedItemMasterIDs, purchasedPartsGroups);
        }


        /// <summary>
        /// Maps one discount row and its preselected filter rows. The caller decides which filter
        /// rows belong, since this overload does not compare template IDs on them.
        /// </summary>
        public static VendorDiscount CreateDiscountFromDataRow(DataRow row, DataRow[] filtersForTemplate, DataTable relatedItemMasterIDs, List<PurchasedPartsGroup> purchasedPartsGroups)
        {
            var result = new VendorDiscount();

            if (row.Table.Columns.Contains("VendorDiscountID") && row["VendorDiscountID"] != DBNull.Value)
            {
                result.VendorDiscountID = Convert.ToInt32(row["VendorDiscountID"]);
            }

            if (row.Table.Columns.Contains("VendorDiscountTemplateID") && row["VendorDiscountTemplateID"] != DBNull.Value)
            {
                result.VendorDiscountTemplateID = Convert.ToInt32(row["VendorDiscountTemplateID"]);
            }

            if (row.Table.Columns.Contains("Overridden") && row["Overridden"] != DBNull.Value)
            {
                result.Overridden = Convert.ToBoolean(row["Overridden"]);
            }


            // Converted via ToString, so the value is parsed as text under the current culture
            // rather than converted numerically.
            if (row.Table.Columns.Contains("CalculatedAmount") && row["CalculatedAmount"] != DBNull.Value)
            {
                result.CalculatedAmount = Convert.ToDecimal(row["CalculatedAmount"].ToString());
            }

            if (row["Amount"] != null && row["Amount"] != DBNull.Value)
            {
                result.Amount = Convert.ToDecimal(row["Amount"]);
            }

            if (row["DiscountType"] != null && row["DiscountType"] != DBNull.Value)
            {
                // Convert.ToByte accepts any numeric or numeric-string value, and a value above
                // 255 or below 0 throws OverflowException before the cast.
                result.DiscountType =  (VendorDiscountType)  Convert.ToByte(row["DiscountType"]);
            }

            if (row["Description"] != null && row["Description"] != DBNull.Value)
            {
                result.Description = row["Description"].ToString();
            }

            // Read again without a Columns.Contains check, so the row's table must contain
            // VendorDiscountTemplateID at this point, even though the earlier read allowed it to
            // be absent.
            if (row["VendorDiscountTemplateID"] != null && row["VendorDiscountTemplateID"] != DBNull.Value)
            {
                result.VendorDiscountTemplateID = Convert.ToInt32(row["VendorDiscountTemplateID"]);
            }

            if (row["Name"] != null && row["Name"] != DBNull.Value)
            {
                result.Name = row["Name"].ToString();
            }

            if (row["DiscountOrder"] != null && row["DiscountOrder"] != DBNull.Value)
            {
                result.Order = Convert.ToInt32(row["DiscountOrder"]);
            }

            if (row["RateType"] != null && row["RateType"] != DBNull.Value)
            {
                result.RateType = (VendorDiscountRateType)Convert.ToByte(row["RateType"]);
            }

            if (row["PartInstructionForRateType"] != null && row["PartInstructionForRateType"] != DBNull.Value)
            {
                result.PartInstructionForRateType = row["PartInstructionForRateType"].ToString();
            }

            if (row["CalculateAcrossShipment"] != null && row["CalculateAcrossShipment"] != DBNull.Value)
            {
                result.CalculateAcrossShipment = Convert.ToBoolean(row["CalculateAcrossShipment"]);
            }

            // Guarded like the first four columns, so rows from tables without this column leave
            // the default.
            if (row.Table.Columns.Contains("ManuallyAddedToPurchaseOrder") && row["ManuallyAddedToPurchaseOrder"] != DBNull.Value)
            {
                result.ManuallyAddedToPurchaseOrder = Convert.ToBoolean(row["ManuallyAddedToPurchaseOrder"]);
            }

            var lFilters = new List<VendorDiscountFilter>();

            // Each row in filtersForTemplate becomes one filter, and an empty array gives an
            // empty, non-null Filters list.
            foreach (DataRow filterRow in filtersForTemplate)
            {
                var filter = new VendorDiscountFilter();

                if (filterRow.Table.Columns.Contains("VendorDiscountFilterID") && filterRow["VendorDiscountFilterID"] != DBNull.Value)
                {
                    filter.VendorDiscountFilterID = Convert.ToInt32(filterRow["VendorDiscountFilterID"]);
                }

                if (filterRow.Table.Columns.Contains("VendorDiscountID") && filterRow["VendorDiscountID"] != DBNull.Value)
                {
                    filter.VendorDiscountID = Convert.ToInt32(filterRow["VendorDiscountID"]);
                }

                if (filterRow.Table.Columns.Contains("PurchasedPartsGroupFilterInclusive") && filterRow["PurchasedPartsGroupFilterInclusive"] != DBNull.Value)
                {
                    filter.PurchasedPartsGroupFilterInclusive = Convert.ToBoolean(filterRow["PurchasedPartsGroupFilterInclusive"]);
                }

                // The group lookup runs only when a groups list was passed. The filter gets a
                // clone of the matching group, so edits to it do not touch the caller's list.
                if (filterRow.Table.Columns.Contains("PurchasedPartsGroupID") && filterRow["PurchasedPartsGroupID"] != DBNull.Value && purchasedPartsGroups != null)
                {
                    foreach (PurchasedPartsGroup pg in purchasedPartsGroups)
                    {
                        // No break follows a match, so when several groups share the ID the last
                        // one in the list wins. With no match, the filter's group stays at
                        // VendorDiscountFilter's default.
                        if (pg.PurchasedPartsGroupID == Convert.ToInt32(filterRow["PurchasedPartsGroupID"]))
                        {
                            filter.PurchasedPartsGroupFilter = (PurchasedPartsGroup)pg.Clone();

                        }
                    }
                }

                if (filterRow["Name"] != null && filterRow["Name"] != DBNull.Value)
                {
                    filter.Name = filterRow["Name"].ToString();
                }

                if (filterRow["FilterType"] != null && filterRow["FilterType"] != DBNull.Value)
                {
                    filter.FilterType = (VendorDiscountFilterType)Convert.ToByte(filterRow["FilterType"]);
                }

                if (filterRow["ItemFilterType"] != null && filterRow["ItemFilterType"] != DBNull.Value)
                {
                    filter.ItemFilterType = (VendorDiscountItemFilterType)Convert.ToByte(filterRow["ItemFilterType"]);
                }

                if (filterRow["ItemFilterValue"] != null && filterRow["ItemFilterValue"] != DBNull.Value)
                {
                    filter.ItemFilterValue = filterRow["ItemFilterValue"].ToString();
                }

                if (filterRow["RangeFilterMethod"] != null && filterRow["RangeFilterMethod"] != DBNull.Value)
                {
                    filter.RangeFilterMethod = (VendorDiscountRangeFilterMethod)Convert.ToByte(filterRow["RangeFilterMethod"]);
                }

                if (filterRow["RangeMin"] != null && filterRow["RangeMin"] != DBNull.Value)
                {
                    filter.RangeMin = Convert.ToDecimal(filterRow["RangeMin"]);
                }

                if (filterRow["RangeMax"] != null && filterRow["RangeMax"] != DBNull.Value)
                {
                    filter.RangeMax = Convert.ToDecimal(filterRow["RangeMax"]);
                }

                lFilters.Add(filter);
            }

            result.Filters = lFilters;

            // Relationship rows are selected by the discount's own template ID once mapping is
            // done. Each non-null ItemMasterID is appended, duplicates included, and a null table
            // skips this step.
            if (relatedItemMasterIDs != null)
            {
                DataRow[] relationshipRows = relatedItemMasterIDs.Select("VendorDiscountTemplateID = " + result.VendorDiscountTemplateID.ToString());

                foreach (DataRow relationshipRow in relationshipRows)
                {
                    if (relationshipRow["ItemMasterID"] != null && relationshipRow["ItemMasterID"] != DBNull.Value)
                    {
                        result.RelatedItemMasterIDs.Add(Convert.ToInt32(relationshipRow["ItemMasterID"]));
                    }
                }
            }

            return result;
        }
    }
}
