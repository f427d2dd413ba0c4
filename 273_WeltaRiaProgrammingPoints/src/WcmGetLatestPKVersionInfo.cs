/*
 * Stores the given int-to-int dictionary in BrandsPKVersions as the same instance, so entries a
 * handler changes are visible to the caller holding it.
 */
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class WcmGetLatestPKVersionInfo : BaseProgrammingPointParams
    {
        public WcmGetLatestPKVersionInfo(clsApplicationObject appObject, Dictionary<int, int> brandsPKVersions) : base(appObject) 
        {
            BrandsPKVersions = brandsPKVersions;
        }
        public Dictionary<int, int> BrandsPKVersions { get; set; }
    }
}
