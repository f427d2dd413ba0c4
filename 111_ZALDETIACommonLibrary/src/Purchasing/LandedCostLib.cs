/*
 * Static helpers for the landed cost model. They read an enum member's Description attribute, test
 * whether a value's text parses as a decimal, and turn a landed cost data row plus a filter table
 * into a LandedCost with its LandedCostFilter list. The loader copies only values that are neither
 * null nor DBNull, so missing data leaves the defaults set by LandedCost and LandedCostFilter in
 * place.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.ComponentModel;

namespace ZALDETIA.CommonLibrary.Purchasing
{
    public static class LandedCostLib
    {
        /// <summary>
        /// Uses reflection to find the enum field named by value.ToString() and returns the first
        /// DescriptionAttribute's text, or the member name when there is none. A value that matches
        /// no single member, such as an undefined number or a combination of flags, has no such
        /// field, so GetField returns null and the call throws.
        /// </summary>
        public static string GetEnumDescription(Enum value)
        {
            DescriptionAttribute[] attributes =
                (DescriptionAttribute[])value.GetType().GetField(value.ToString()).GetCustomAttributes(typeof(DescriptionAttribute), false);

            if (attributes != null && attributes.Length > 0)
                return attributes[0].Description;
            else
                return value.ToString();
        }

        /// <summary>
        /// Parses dt.ToString() with decimal.TryParse under the current culture. For example,
        /// "12.5" gives true, "abc" gives false, and DBNull.Value, whose text is empty, gives
        /// false. A null dt throws.
        /// </summary>
        public static bool IsNumeric(object dt)
        {
            decimal Num;
            bool isNum = decimal.TryParse(dt.ToString(), out Num);
            return isNum;
        }
        /// <summary>
        /// Every column is read by name, so the row and filter tables must contain them all or the
        /// DataRow indexer throws. Enum and int values use direct casts, which unbox, so they must
        /// be stored as the target's underlying type. Cost, RangeMin and RangeMax go through
        /// Convert.ToDecimal and accept other numeric types.
        /// </summary>
        public static LandedCost CreateLandedCostFromDataRow(DataRow dr, DataTable dtFilters)
        {
            var Result = new LandedCost();
            if (dr["Cost"] != null && dr["Cost"] != DBNull.Value)
            {
                Result.Cost = Convert.ToDecimal(dr["Cost"]);
            }
            if (dr["CostType"] != null && dr["CostType"] != DBNull.Value)
            {
                Result.CostType = (LandedCostCostType)dr["CostType"];
            }
            if (dr["Description"] != null && dr["Description"] != DBNull.Value)
            {
                Result.Description = dr["Description"].ToString();
            }
            if (dr["DistributionMethod"] != null && dr["DistributionMethod"] != DBNull.Value)
            {
                Result.DistributionMethod = (LandedCostDistributionMethod)dr["DistributionMethod"];
            }
            if (dr["LandedCostTemplateID"] != null && dr["LandedCostTemplateID"] != DBNull.Value)
            {
                Result.LandedCostTemplateID = (int)dr["LandedCostTemplateID"];
            }
            if (dr["Name"] != null && dr["Name"] != DBNull.Value)
            {
                Result.Name = dr["Name"].ToString();
            }
            if (dr["LandedCostOrder"] != null && dr["LandedCostOrder"] != DBNull.Value)
            {
                Result.Order = (int)dr["LandedCostOrder"];
            }
            if (dr["RateType"] != null && dr["RateType"] != DBNull.Value)
            {
                Result.RateType = (LandedCostRateType)dr["RateType"];
            }
            if (dr["PartInstructionForDistribution"] != null && dr["PartInstructionForDistribution"] != DBNull.Value)
            {
                Result.PartInstructionForDistribution = dr["PartInstructionForDistribution"].ToString();
            }
            if (dr["PartInstructionForRateType"] != null && dr["PartInstructionForRateType"] != DBNull.Value)
            {
                Result.PartInstructionForRateType = dr["PartInstructionForRateType"].ToString();
            }
            if (dr["CalculateAcrossShipment"] != null && dr["CalculateAcrossShipment"] != DBNull.Value)
            {
                Result.CalculateAcrossShipment = Convert.ToBoolean(dr["CalculateAcrossShipment"]);
            }
            var lFilters = new List<LandedCostFilter>();
            // The whole filter table is scanned, and a row is kept only when its
            // LandedCostTemplateID equals the one read above. This lets one table hold filters for
            // many templates, and it relies on the template ID having been set before the loop.
            foreach (DataRow Filter in dtFilters.Rows)
            {
                if (Filter["LandedCostTemplateID"] != null && Filter["LandedCostTemplateID"] != DBNull.Value && (int)Filter["LandedCostTemplateID"] == Result.LandedCostTemplateID)
                {
                    // PPGFilter, PPGFilterInclusive and LandedCostFilterID are not read here, so
                    // loaded filters have no parts group and keep PPGFilterInclusive true.
                    var oFilter = new LandedCostFilter();
                    oFilter.LandedCostTemplateID = (int)dr["LandedCostTemplateID"];
                    if (Filter["Name"] != null && Filter["Name"] != DBNull.Value)
                    {
                        oFilter.Name = Filter["Name"].ToString();
                    }
                    if (Filter["FilterType"] != null && Filter["FilterType"] != DBNull.Value)
                    {
                        oFilter.FilterType = (LandedCostFilterType)Filter["FilterType"];
                    }
                    if (Filter["ItemFilterType"] != null && Filter["ItemFilterType"] != DBNull.Value)
                    {
                        oFilter.ItemFilterType = (LandedCostItemFilterType)Filter["ItemFilterType"];
                    }
                    if (Filter["ItemFilterValue"] != null && Filter["ItemFilterValue"] != DBNull.Value)
                    {
                        oFilter.ItemFilterValue = Filter["ItemFilterValue"].ToString();
                    }
                    if (Filter["RangeFilterMethod"] != null && Filter["RangeFilterMethod"] != DBNull.Value)
                    {
                        oFilter.RangeFilterMethod = (LandedCostRangeFilterMethod)Filter["RangeFilterMethod"];
                    }
                    if (Filter["RangeMin"] != null && Filter["RangeMin"] != DBNull.Value)
                    {
                        oFilter.RangeMin = Convert.ToDecimal(Filter["RangeMin"]);
                    }
                    if (Filter["RangeMax"] != null && Filter["RangeMax"] != DBNull.Value)
                    {
                        oFilter.RangeMax = Convert.ToDecimal(Filter["RangeMax"]);
                    }
                    lFilters.Add(oFilter);
                }

            }
            Result.Filters = lFilters;

            return Result;

        }
    }
}
