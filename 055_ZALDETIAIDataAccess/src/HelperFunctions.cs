using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Brands;
using WeltaRia.WebCommon;

namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Helpers shared by data access callers that pick a vendor-specific data source or pass number
    /// lists as text.
    /// </summary>
    public static class HelperFunctions
    {
        /// <summary>
        /// Some costs are set on Brands and Brands are also attached to vendors.
        /// DataAccess methods need to sometimes be accessed with vendor-specific dataaccess objects.
        /// </summary>
        /// <param name="brandID"></param>
        /// <returns>IDataAccess - if brandID isn't null and is attached to a vendor it'll return the pkvendor dataaccess. Otherwise it'll return this datatccess object.</returns>
        public static IDataAccess GetVendorDataAccessFromBrandID(int brandID, IDataAccess masterDataAccess)
        {
            // Stays null unless the brand names a vendor backend that matches an active vendor.
            PKVendor oVendor = null;
            IDataAccess iAccess = null;
            //Find the brand. If the brand's not attached to a vendor, use the master dataaccess.
            CPBrand br = masterDataAccess.GetAllBrands(false).Find(delegate(CPBrand cpb) { return cpb.BrandID == brandID; });
            // A brand with an empty or null vendor backend name is treated as not attached to a
            // vendor.
            if (br != null && string.IsNullOrEmpty(br.PKVendorBackendName) == false)
            {
                //Look through the vendors in the database to find the correct vendor.
                foreach (PKVendor v in masterDataAccess.GetActivePKVendors(true))
                {
                    // Vendors are matched by backend name with an ordinal, case-sensitive
                    // comparison. The first active match wins.
                    if (v.BackendName == br.PKVendorBackendName)
                    {
                        oVendor = v;
                        break;
                    }
                }
            }

            //Vendor might be null if there was no vendor for the brand.
            if (oVendor != null)
            {
                // Only reached when an active vendor matched, so the vendor-specific data access
                // is built from a non-null vendor.
                iAccess = masterDataAccess.GetPKVendorDataAccess(oVendor);
            }
            else
            {
                // The fallback covers an unknown brand, a brand with no vendor, and a vendor name
                // with no active match.
                iAccess = masterDataAccess;
            }
            return iAccess;
        }

        /// <summary>
        /// Converts a List of Int into a comma delimited string. eg: 0, 15, 12, 4
        /// Some Queries acccept Lists of Ints, but for some reason the WebServices don't serialize the List correctly.
        /// </summary>
        /// <param name="intList"></param>
        /// <returns></returns>
        public static string ConvertIntListToCommaDelimitedList(List<int> intList)
        {
            // A null list gives an empty string. An empty list also ends up empty, because Join of
            // no items returns "".
            if (intList == null) { return string.Empty; }
            // A single value needs no separator. The general path below would give the same text.
            if (intList.Count == 1) { return intList[0].ToString(); }
            List<string> tmpList = intList.ConvertAll(delegate (int i) { return i.ToString(); });
            // Values are joined with a bare comma and no space, so [0, 15, 12] becomes "0,15,12".
            return string.Join(",", tmpList.ToArray());
        }
    }
}
