using System;
using System.IO;
using System.Linq;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class ContactSearchTests
    {
        // The contact search pages in the order asked for: sorted by last name descending (no sort column given), the
        // second page of two holds the last contact of that order. 121's server search builds the same paging query; the
        // offline copy in 106 runs it on the local SQLite file.
        [Fact]
        public void ContactSearch_DescendingByLastName_SecondPageHoldsTheLastContactOfThatOrder()
        {
            clsDataAccess lda = LocalDataAccessTests.CreateLocalDataAccess(out string folder);
            foreach (string lastName in new[] { "Adams", "Baker", "Clark" })
            {
                ClientsStruct contact = new ClientsStruct { ShipName = lastName + " Homes", ShipLastName = lastName };
                lda.AddClient(ref contact);
            }
            var search = new SqlSearchList();
            search.Add(new SqlSearch { FieldName = "ShipName", FieldType = typeof(string), Search = "*Homes" });

            int maxPage = 0;
            Assert.Equal(new[] { "Clark", "Baker" }, lda.PerformContactSearch(search, 1, 2, null, false, ref maxPage).Cast<ClientsStructSearchResult>().Select(c => c.ShipLastName));
            Assert.Equal(new[] { "Adams" }, lda.PerformContactSearch(search, 2, 2, null, false, ref maxPage).Cast<ClientsStructSearchResult>().Select(c => c.ShipLastName));
            Assert.Equal(2, maxPage);
            lda.Dispose();
            Directory.Delete(folder, true);
        }
    }
}
