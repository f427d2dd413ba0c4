using System;
using System.Data.Common;
using System.IO;
using System.Linq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.LocalDataAccess;

namespace Suite.Tests
{
    public class LocalDataAccessTests
    {
        // The local data access as the application object makes it, on a SQLite file that it creates in a new folder
        // (the program builds its paths with backslashes: MONO_IOMAP=all).
        internal static clsDataAccess CreateLocalDataAccess(out string folder)
        {
            folder = Path.Combine(Path.GetTempPath(), "lda" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            clsApplicationConfiguration appConfig = new clsApplicationConfiguration(folder, true);
            clsDataAccess lda = new clsDataAccess(appConfig.ClientTaxCodeLocation, folder, appConfig.BrandFilter, appConfig);
            lda.Initialize(folder + @"\centerpoint.db3");
            lda.UserID = Guid.NewGuid();
            return lda;
        }

        // A client row as the login's synchronisation leaves it (status null where the server gives none).
        internal static void AddClient(clsDataAccess lda, Guid id, string name, object status)
        {
            using (DbConnection conn = lda.GetDBConnection())
            using (DbCommand cmd = conn.CreateCommand())
            {
                cmd.CommandText = "INSERT INTO Clients (ClientID, ClientName, Status) VALUES (@ClientID, @ClientName, @Status)";
                foreach (var value in new[] { Tuple.Create("@ClientID", (object)id), Tuple.Create("@ClientName", (object)name), Tuple.Create("@Status", status ?? DBNull.Value) })
                {
                    DbParameter p = cmd.CreateParameter();
                    p.ParameterName = value.Item1;
                    p.Value = value.Item2;
                    cmd.Parameters.Add(p);
                }
                cmd.ExecuteNonQuery();
            }
        }

        // No filter (ClientFilter.None, as the client lists of 121, 214 and 219 ask for all clients) lists a client without
        // a status and a prospective one; the active filter leaves the prospect out.
        [Fact]
        public void ClientsForUser_WithNoFilter_ListClientsWithoutAStatusAndProspects()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            Guid unset = Guid.NewGuid(), prospect = Guid.NewGuid();
            AddClient(lda, unset, "Smith Windows", null);
            AddClient(lda, prospect, "Lakeside Homes", (int)StatusTypes.Prospect);

            Assert.Equal(new[] { "Lakeside Homes", "Smith Windows" }, lda.GetClientsForUser(lda.UserID, true, false, ClientFilter.None).Cast<NameGUID>().Select(c => c.Name));
            Assert.Equal(unset, Assert.Single(lda.GetClientsForUser(lda.UserID, true, false, ClientFilter.ShowActive).Cast<NameGUID>()).ID);
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        [Fact]
        public void AddQuote_SavesTheQuoteRecord_AndReadsItBack()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            clsQuotation quote = new clsQuotation();
            quote.QuotationID = Guid.NewGuid();
            quote.QuotationName = "Kitchen windows";

            Assert.True(lda.AddQuote(quote));

            var info = lda.GetQuoteLimitedInfo(quote.QuotationID, false);
            Assert.Equal(quote.QuotationID, info.QuoteID);
            Assert.Equal("Kitchen windows", info.QuoteName);
            Assert.Contains(quote.QuotationID, lda.GetUserRecentQuoteIDs(lda.UserID));
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // The server's time stamp is kept (encrypted) in the MachineID row that GetMID makes: it is read back to the
        // second, and the writes right after a read and after a save go through (no reader left holding the file).
        // Remove from tree on a dealer's saved quote: its rows and its files under Save/ go.
        [Fact]
        public void DeleteQuote_RemovesTheSavedQuoteWhole()
        {
            string dir = Path.Combine(Path.GetTempPath(), "del" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            var app = ProjectTreeAndQuoteTests.CreateApp(dir, Guid.NewGuid());
            clsQuotation quote = DealerServer.SaveNewQuote(app, "Porch doors", "Patio door");
            string id = quote.QuotationID.ToString();
            Assert.NotEmpty(Directory.GetFileSystemEntries(Path.Combine(dir, "Save"), id + "*"));

            Assert.True(app.DataAccess.DeleteQuote(quote.QuotationID));
            Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(dir, "Save"), id + "*"));
            Assert.Equal(Guid.Empty, app.LocalDataAccess.GetQuoteLimitedInfo(quote.QuotationID, false).QuoteID);
            Assert.DoesNotContain(quote.QuotationID, app.LocalDataAccess.GetUserRecentQuoteIDs(app.User.UserID));
            app.LocalDataAccess.Dispose();
            Directory.Delete(dir, true);
        }

        [Fact]
        public void ServerTimeStamp_IsReadBack_AndTheNextWriteSucceeds()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            lda.GetMID();
            DateTime stamp = new DateTime(2026, 12, 15, 10, 30, 0);

            lda.SaveServerTimeStamp(stamp);
            Assert.Equal(stamp, lda.GetLastServerTimeStamp());
            lda.SaveServerTimeStamp(stamp.AddHours(1));
            lda.SetMID(Guid.NewGuid());

            Assert.Equal(stamp.AddHours(1), lda.GetLastServerTimeStamp());
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // PK management (019) stamps the versions never opened with today's date, then lists the window and door
        // configurator's versions with their last access.
        [Fact]
        public void ConfiguratorVersions_AreReadBack_WithTheirLastAccessDate()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            lda.SetAllPKLastAccessedDates();

            var versions = lda.GetConfiguratorVersions(lda.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor), true, true, true).Tables["Versions"];
            Assert.Single(versions.Rows);
            Assert.Equal(1, Convert.ToInt32(versions.Rows[0]["PKVersion"]));
            Assert.Equal(DateTime.Today, versions.Rows[0]["LastAccessed"]);
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // The contact search (File > Edit > Contact with server contacts, the new quote's contact search) finds a stored
        // contact by its last name; its count of matching contacts comes back from SQLite as a 64-bit number.
        // A quote downloaded from the server whose project has a server id: the project is stored with the quote (the add,
        // then the edit of a second download), and it leaves the local database free for the next write.
        [Fact]
        public void DownloadedQuoteWithAServerProject_StoresTheProject_AndTheNextWriteSucceeds()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            clsQuotation quote = new clsQuotation { QuotationID = Guid.NewGuid(), QuotationName = "Porch doors" };
            quote.ProjectInfo = new ProjectData { ProjectID = 7, ProjectName = "Jones" };

            Assert.True(lda.SaveDownloadedQuote(quote, lda.UserID, null));
            Assert.True(lda.SaveDownloadedQuote(quote, lda.UserID, null));
            Assert.Equal(7, lda.GetProjectID("Jones", null));
            Assert.True(lda.AddQuote(new clsQuotation { QuotationID = Guid.NewGuid(), QuotationName = "Kitchen windows" }));
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        [Fact]
        public void ContactSearch_FindsTheStoredContactByItsLastName()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            ClientsStruct contact = new ClientsStruct { ShipName = "Ann Smith", ShipFirstName = "Ann", ShipLastName = "Smith" };
            lda.AddClient(ref contact);
            var search = new ZALDETIA.CommonLibrary.NameValue.SqlSearchList();
            search.Add(new ZALDETIA.CommonLibrary.NameValue.SqlSearch { FieldName = "ShipLastName", FieldType = typeof(string), Search = "Smith" });

            ClientsStructSearchResult found = Assert.Single(lda.PerformContactSearch(search));
            Assert.Equal(contact.ClientID, found.ContactID);
            Assert.Equal("Ann Smith", found.ShipName);
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        [Fact]
        public void GetNextMessage_ReadsTheHighestRankedSavedMessage()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            Message older = new Message { UserID = lda.UserID, MessageID = Guid.NewGuid(), MessageName = "old", MessageText = "<a />", MessageDate = DateTime.Now.AddHours(-1), BackGroundProcessing = true };
            Message urgent = new Message { UserID = lda.UserID, MessageID = Guid.NewGuid(), MessageName = "urgent", MessageText = "<b />", MessageDate = DateTime.Now, BackGroundProcessing = true, ReasonForLocalDL = 2 };

            Assert.True(lda.SaveMessages(new System.Collections.Generic.List<Message> { older, urgent }));

            Message next = lda.GetNextMessage();
            Assert.Equal(urgent.MessageID, next.MessageID);
            Assert.Equal("urgent", next.MessageName);
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        [Fact]
        public void LoadProjectsForTQ4Win_ListsTheUsersTouchQuoteProjects()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            clsQuotation project = new clsQuotation();
            project.QuotationID = Guid.NewGuid();
            project.QuotationName = "Smith remodel";
            project.TouchQuote.QuoteType = TabletQuoteType.SiteMeasurement;
            project.SiteMeasurementDate = new DateTime(2026, 12, 16, 9, 30, 0);
            clsQuotation quote = new clsQuotation();
            quote.QuotationID = Guid.NewGuid();
            quote.QuotationName = "Kitchen windows";

            Assert.True(lda.AddQuote(project));
            Assert.True(lda.AddQuote(quote));

            var projects = lda.LoadProjectsForTQ4Win(lda.UserID);
            Assert.Single(projects);
            Assert.Equal(project.QuotationID, projects[0].ProjectID);
            Assert.Equal("Smith remodel", projects[0].ProjectName);
            Assert.Equal(new DateTime(2026, 12, 16, 9, 30, 0), projects[0].AppointmentTime);
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // The message count on the main screen counts only the messages still unread: a shown message the user has read
        // is left out.
        [Fact]
        public void UnreadMessageCount_LeavesOutAShownMessageThatWasRead()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            Message read = new Message { UserID = lda.UserID, MessageID = Guid.NewGuid(), MessageName = "read", MessageText = "<a />", MessageDate = DateTime.Now, DisplayMessageToUser = true, MessageRead = true };
            Message unread = new Message { UserID = lda.UserID, MessageID = Guid.NewGuid(), MessageName = "new", MessageText = "<b />", MessageDate = DateTime.Now, DisplayMessageToUser = true };

            Assert.True(lda.SaveMessages(new System.Collections.Generic.List<Message> { read, unread }));
            Assert.Equal(1, lda.GetUnreadMessageCount());
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // The login's synchronisation replaces the brand list; when the new list cannot be written, the brands saved
        // before stay.
        [Fact]
        public void SaveBrands_ThatFails_KeepsTheBrandsSavedBefore()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            Assert.True(lda.SaveBrands(new ZALDETIA.CommonLibrary.Brands.CPBrandList { new ZALDETIA.CommonLibrary.Brands.CPBrand { BrandID = 1, DisplayName = "Oak" } }));

            Assert.ThrowsAny<Exception>(() => lda.SaveBrands(new ZALDETIA.CommonLibrary.Brands.CPBrandList {
                new ZALDETIA.CommonLibrary.Brands.CPBrand { BrandID = 2, DisplayName = "Pine" }, new ZALDETIA.CommonLibrary.Brands.CPBrand { BrandID = 2, DisplayName = "Pine" } }));
            Assert.Equal(new[] { 1 }, lda.GetAllBrands(false).Select(b => b.BrandID));
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        // A manufacturer's user list (advanced search, print headers) holds the users whose group is at most at the
        // manufacturer's own security level.
        [Fact]
        public void UsersCorrespondingToAManufacturer_AreTheUsersUpToItsSecurityLevel()
        {
            clsDataAccess lda = CreateLocalDataAccess(out string folder);
            Guid admins = Guid.NewGuid(), sales = Guid.NewGuid(), owners = Guid.NewGuid(), ann = Guid.NewGuid(), bob = Guid.NewGuid();
            var encryption = new ZALDETIA.CommonLibrary.Security.Encryption();
            using (DbConnection conn = lda.GetDBConnection())
            {
                foreach (var row in new[] { Tuple.Create(admins, 5), Tuple.Create(sales, 3), Tuple.Create(owners, 9) })
                    Execute(conn, "INSERT INTO Groups (GroupID, GroupSecurityLevel) VALUES (@p0, @p1)", row.Item1, row.Item2);
                foreach (var row in new[] { Tuple.Create(lda.UserID, admins, "admin"), Tuple.Create(ann, sales, "ann"), Tuple.Create(bob, owners, "bob") })
                    Execute(conn, "INSERT INTO Users (UserID, GroupID, UserNameEnc, FullName) VALUES (@p0, @p1, @p2, @p3)", row.Item1, row.Item2, encryption.Encrypt(row.Item3), row.Item3);
            }

            Assert.Equal(new[] { "admin", "ann" }, lda.GetUsersCorrespondingTo(lda.UserID, true).Cast<WeltaRia.WebCommon.UserDataMgt>().Select(u => u.UserName).OrderBy(n => n));
            lda.Dispose();
            Directory.Delete(folder, true);
        }

        private static void Execute(DbConnection conn, string sql, params object[] values)
        {
            using (DbCommand cmd = conn.CreateCommand())
            {
                cmd.CommandText = sql;
                for (int i = 0; i < values.Length; i++)
                {
                    DbParameter p = cmd.CreateParameter();
                    p.ParameterName = "@p" + i;
                    p.Value = values[i];
                    cmd.Parameters.Add(p);
                }
                cmd.ExecuteNonQuery();
            }
        }
    }
}
