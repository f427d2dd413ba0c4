using ZALDETIA.CommonLibrary.Brands;

namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    /// <summary>
    /// Where a conformance rule runs: the product knowledge database it queries, the folder of its images, and
    /// the brands (for the rules that look at every brand's files).
    /// </summary>
    public class PKEnvironment
    {
        public PKEnvironment(string paradigmPlusConnectionString, string pkImagesPath)
        {
            ParadigmPlusConnectionString = paradigmPlusConnectionString;
            PKImagesPath = pkImagesPath;
        }

        public string ParadigmPlusConnectionString { get; set; }
        public string PKImagesPath { get; set; }
        public BrandList Brands { get; set; }
        public Brand CurrentBrand { get; set; }
    }
}
