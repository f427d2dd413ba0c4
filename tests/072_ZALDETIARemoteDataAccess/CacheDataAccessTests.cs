/*
 * Builds an autoloader cache tree under a temporary root, with three package folders under
 * Configurators/PP/PP1 that each hold a BrandA/v2.ver file. It then asks CacheDataAccess for the
 * catalog versions newer than 10 for one brand.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Xunit;
using ZALDETIA.RemoteDataAccess;

namespace Suite.Tests
{
    public class CacheDataAccessTests
    {
        // Of the catalog packages in the autoloader cache, only those newer than the installed one whose brand
        // folder holds a v2 .ver file for that package number are found.
        [Fact]
        public void FindsNewerValidPackagesInCache()
        {
            string root = Path.Combine(Path.GetTempPath(), "d072cache" + Guid.NewGuid().ToString("N"));
            string pp1 = Path.Combine(root, "AutoloaderFiles", "Centerpoint", "Configurators", "PP", "PP1");
            void Ver(string pk, string text)
            {
                Directory.CreateDirectory(Path.Combine(pp1, pk, "BrandA"));
                File.WriteAllText(Path.Combine(pp1, pk, "BrandA", "v2.ver"), text);
            }
            // Worked case: pk12.patch's file names 12, which is above 10, so it is found. pk13's
            // file names 99, not 13, so it is left out, and pk9 is below 10.
            Ver("pk12.patch", "v2 12");
            Ver("pk13", "v2 99");
            Ver("pk9", "v2 9");
            try
            {
                var cache = new CacheDataAccess();
                Assert.True(cache.InitializeAutoloaderCache(root));

                // The brand is asked for as "branda", yet the BrandA folder is found.
                var found = cache.GetCatalogVersions(10, new List<CatalogVersion> { new CatalogVersion { BrandName = "branda", BrandID = 5 } });

                var only = Assert.Single(found);
                Assert.Equal(12, only.PKVersion);
                // BrandID comes from the requested CatalogVersion, not from the folder.
                Assert.Equal(5, only.BrandID);
                Assert.True(cache.PKBrandFolderExists(only));
            }
            finally
            {
                Directory.Delete(root, true);
            }
        }
    }
}
