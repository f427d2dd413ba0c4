using System;
using System.IO;
using Xunit;
using ZALDETIA.AdvancedSearch;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class BaseAdvancedSearchTests
    {
        // A manufacturer's quote search: the search screen's fields are set up from the configuration, a quote number
        // with a wildcard becomes a LIKE clause of the SQL search, and an exact PO number an equality.
        [Fact]
        public void QuoteSearchTurnsTheFieldsIntoTheSqlSearchClauses()
        {
            string folder = Path.Combine(Path.GetTempPath(), "advsearch" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            var appConfig = new clsApplicationConfiguration(folder, true);
            var lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            lda.Initialize(folder + @"\centerpoint.db3");
            try
            {
                var search = new BaseAdvancedSearch(Guid.NewGuid(), lda, appConfig);
                search.Initialize();
                Assert.True(search.SearchObject.Set(BaseAdvancedSearch.FieldName.QuoteNumber, "Q1*"));
                Assert.True(search.SearchObject.Set(BaseAdvancedSearch.FieldName.PONumber, "PO-7"));

                SqlSearchParameters query = search.BuildSqlQuery();

                Assert.Contains(query.WhereClauses, w => w.Contains("QuoteNumber") && w.Contains("LIKE 'Q1%'"));
                Assert.Contains(query.WhereClauses, w => w.Contains("PONumber") && w.Contains("= 'PO-7'"));
            }
            finally
            {
                lda.Dispose();
                Directory.Delete(folder, true);
            }
        }
    }
}
