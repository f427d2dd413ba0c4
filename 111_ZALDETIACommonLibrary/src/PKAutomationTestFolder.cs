// PKAutomationTestFolder, PricingPackage: a PK test template's stock unit test folder and its source price list package
// (rows of PKAutomationTestFolder and PKAutomationPackage), used by 121 RemoteDataAccessSQL.PKTestAutomation through
// PKTestTemplate.StockUnits / SourcePL.
using System;

namespace ZALDETIA.CommonLibrary
{
    public class PKAutomationTestFolder
    {
        public PKAutomationTestFolder() { }
        public PKAutomationTestFolder(int id) { ID = id; }

        public int ID { get; set; }
        public Guid TestFolderID { get; set; }
        public bool Recycle { get; set; }
        public string RunAsUserEmail { get; set; }
    }

    public class PricingPackage
    {
        public PricingPackage() { }
        public PricingPackage(int plID) { PlId = new PricingPackagePriceList(plID); }

        /// <summary>The price list the package prices from.</summary>
        public PricingPackagePriceList PlId { get; set; }
        public int PackageID { get; set; }
        public string Name { get; set; }
        public bool Recycle { get; set; }
        public string RunAsUserEmail { get; set; }
    }

    /// <summary>A pricing package's price list, by its ID (the PLID column).</summary>
    public class PricingPackagePriceList
    {
        public PricingPackagePriceList() { }
        public PricingPackagePriceList(int id) { Id = id; }

        public int Id { get; set; }
    }
}
