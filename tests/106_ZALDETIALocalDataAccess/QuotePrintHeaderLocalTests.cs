/*
 * Checks that quote print headers written through the local data access are read back for the user
 * they belong to, with their ID, name, default flag and logo bytes. The test builds a temporary
 * folder, an application configuration over it, and a data access on a database file in that
 * folder. It removes all of them in the finally block, whether or not the assertions pass.
 */
using System;
using System.IO;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class QuotePrintHeaderLocalTests
    {
        // On a local database that the local data access creates from its schema, the print headers it writes (header,
        // logo, user link) are the ones it reads back for the user.
        [Fact]
        public void AddQuoteHeaders_OnAFreshLocalDatabase_AreReadBackForTheUser()
        {
            string folder = Path.Combine(Path.GetTempPath(), "lda" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            clsApplicationConfiguration appConfig = new clsApplicationConfiguration(folder, true);
            clsDataAccess lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            // The database file sits inside the temporary folder, so the Directory.Delete in the
            // finally block removes it with the rest.
            lda.Initialize(folder + @"\centerpoint.db3");
            Guid userID = Guid.NewGuid();
            QuotePrintHeader header = new QuotePrintHeader { QuotePrintHeaderID = Guid.NewGuid(), RealName = "Main office",
                FormattedAddressInfomation = "1 Main St", LogoID = "logo1", Logo = new byte[] { 1, 2, 3 }, Default = true, UserID = userID };
            QuotePrintHeaderList list = new QuotePrintHeaderList();
            list.Add(header);
            try
            {
                // This empty read first shows that any header found later came from
                // AddQuoteHeaders and not from the new database.
                Assert.Empty(lda.GetQuotePrintHeaders(userID));
                Assert.True(lda.AddQuoteHeaders(list, null));

                QuotePrintHeaderList read = lda.GetQuotePrintHeaders(userID);
                Assert.Single(read);
                Assert.Equal(header.QuotePrintHeaderID, read[0].QuotePrintHeaderID);
                Assert.Equal("Main office", read[0].RealName);
                Assert.True(read[0].Default);
                Assert.Equal(new byte[] { 1, 2, 3 }, read[0].Logo);
            }
            finally
            {
                // Dispose comes before Directory.Delete so the data access is released before its
                // folder is removed.
                lda.Dispose();
                Directory.Delete(folder, true);
            }
        }
    }
}
