using System;
using System.IO;
using System.Linq;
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

        // A tablet quote search over its site measurement, follow-up and year built ranges: each range gets parameters of
        // its own, so the SQL search declares no name twice.
        [Fact]
        public void TabletSearchGivesEachDateRangeItsOwnSqlParameters()
        {
            string folder = Path.Combine(Path.GetTempPath(), "advsearch" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            var appConfig = new clsApplicationConfiguration(folder, true);
            var lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            lda.Initialize(folder + @"\centerpoint.db3");
            try
            {
                var search = new BaseAdvancedSearch(Guid.NewGuid(), lda, appConfig);
                search.InitializeTouchQuote();
                Assert.True(search.SearchObject.Set(BaseAdvancedSearch.FieldName.SiteMeasurementDate, "2024-01-01 - 2024-01-31"));
                Assert.True(search.SearchObject.Set(BaseAdvancedSearch.FieldName.FollowupDate, "2024-02-01 - 2024-02-29"));
                Assert.True(search.SearchObject.Set(BaseAdvancedSearch.FieldName.YearBuilt, "1990-01-01 - 1999-12-31"));

                SqlSearchParameters query = search.BuildSqlQuery();

                Assert.Equal(6, query.SqlParameters.Count);
                Assert.Equal(6, query.SqlParameters.ConvertAll(p => p.Name).Distinct().Count());
            }
            finally
            {
                lda.Dispose();
                Directory.Delete(folder, true);
            }
        }

        // Quick find (and the project list's download searches) as FormQuickFind makes its search online: the users the server
        // associates with the user come through 072's data access (the user itself and those of associations.txt), and a quote
        // only on the server is found by its number.
        [Fact]
        public void QuickFindOnline_ListsTheAssociatedUsersAndFindsAServerQuoteByNumber()
        {
            using (var server = new DealerServer())
            {
                File.WriteAllText(Path.Combine(server.Folder, "server", "users.txt"), "jdoe s3cret\nann s3cret\nbob s3cret\n");
                File.WriteAllText(Path.Combine(server.Folder, "server", "associations.txt"), "jdoe ann\n");
                server.Start();
                var office = server.Installation("office");
                var quote = DealerServer.SaveNewQuote(office, "Porch doors", "Patio door");
                string error = "";
                Assert.True(new ZALDETIA.QuoteManagement.QuoteServerSave(office).DoServerSave(quote, ref error, true), error);
                var laptop = server.Installation("laptop");
                laptop.CreateNetworkMonitor();
                laptop.StartNetworkMonitor();   // online, as the main window makes the session
                for (DateTime end = DateTime.Now.AddSeconds(20); !laptop.NetworkIsAvailable && DateTime.Now < end; System.Threading.Thread.Sleep(100)) { }

                var search = new BaseAdvancedSearch(UserManagementDataAccessTests.Id("jdoe"), false, true, laptop.DataAccess, laptop);
                search.InitializeWebService(new System.Collections.ArrayList { laptop.AppConfig.RemoteServer1 }, laptop.AppConfig.QuoteService);
                search.Initialize();
                search.UseWebService = true;
                Assert.True(search.SearchObject.Set(BaseAdvancedSearch.FieldName.QuoteNumber, quote.UserQuoteNumber));

                Assert.Equal(new[] { "jdoe", "ann" }, search.Users.ConvertAll(u => u.UserName));
                Assert.Equal(quote.QuotationID.ToString(), Assert.Single(search.DoSearch().SearchResultList).FieldsList[0].Value);
                laptop.StopNetworkMonitor();
            }
        }
    }
}
