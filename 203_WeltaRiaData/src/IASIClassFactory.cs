using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// Creates the product-knowledge classes (windows, windowsets, grilles, libraries, ...) of a brand from its
    /// assemblies; the data access hands it out as IDataAccess.ClassFactory (implemented by TelvoTia).
    /// </summary>
    public interface IASIClassFactory : IDisposable
    {
        void Initialize(bool Debug, string sDataBaseLocation, string sWorkingPath, string CompanyNameSpace, string ConfiguratorPath, Object ExtraInformation, int CompiledDLLType, object CacheObject, object AvailableBrands, int PKVersion, bool Remote, bool UseCTest, string PrivatePath, bool NGENCompliantPKLoading, bool RemoveConfiguratorDirectoryFromPrivateBinPaths, PKCacheLogLevels traceLevels, bool IsBackupMode);

        PKDataCache GeneratePKCache(List<PKDLLTypes> lstPKCacheExclusion, ZALDETIA.CommonLibrary.Brands.BrandList brandsToCache, int windowLimit, int grilleAppLimit, int grillePatternLimit, int pkLibraryLimit, object mruInformation, bool allowLimitedCache);

        Object GetObject(string Type, string ID, string Moniker, int BrandID);

        Object GetObject(string Type, string ID, int BrandID);

        Object GetObject(string Type, int BrandID, out Exception FailedException);

        Object GetObject(string Type, int BrandID);
    }
}
