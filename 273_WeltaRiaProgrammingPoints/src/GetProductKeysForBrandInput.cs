/*
 * Pairs a request for the product keys of one brand, given by integer BrandID together with the
 * application object, with a result whose ProductKeys list starts empty rather than null, so it
 * can be filled or looped over at once.
 */
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    public class GetProductKeysForBrandInput : BaseProgrammingPointParams
    {
        public GetProductKeysForBrandInput(clsApplicationObject appObject, int brandID) : base(appObject)
        {
            BrandID = brandID;
        }

        public int BrandID { get; set; }
    }

    public class GetProductKeysForBrandResults
    {
        public GetProductKeysForBrandResults()
        {
            ProductKeys = new List<string>();
        }

        public List<string> ProductKeys { get; set; }
    }
}
