using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using WeltaRia;
using WeltaRia.ClientApplication;
using WeltaRia.DaltaRix;
using WeltaRia.TalbeNor;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.QuoteManagement;
using ZALDETIA.User;

namespace Suite.Tests
{
    /// <summary>
    /// The server's stand-in on a local port with a server folder, and the installations of one dealer that talk to it
    /// (each its own folder and local database, configured for the server as paradigmIP.config sets it).
    /// </summary>
    public sealed class DealerServer : IDisposable
    {
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "jobs-" + Guid.NewGuid().ToString("N"));
        public readonly string Address;
        public readonly Guid UserID = Guid.NewGuid();
        private Process m_oServer;

        public DealerServer()
        {
            ZALDETIA.Versioning.ApplicationVersioning.ResetServerVersioning(); // a new program asks this server
            Directory.CreateDirectory(Path.Combine(Folder, "server"));
            var tcp = new TcpListener(IPAddress.Loopback, 0);
            tcp.Start();
            Address = "http://127.0.0.1:" + ((IPEndPoint)tcp.LocalEndpoint).Port + "/";
            tcp.Stop();
        }

        public void Start()
        {
            m_oServer = Process.Start(new ProcessStartInfo("mono", "\"" + typeof(AutoloaderServices.Program).Assembly.Location + "\" " + Address +
                " \"" + Path.Combine(Folder, "server") + "\"") { UseShellExecute = false, RedirectStandardOutput = true });
            m_oServer.StandardOutput.ReadLine();
        }

        public clsApplicationObject Installation(string name)
        {
            string dir = Path.Combine(Folder, name);
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION/>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"" + Address +
                "\" QuoteService=\"QuoteService.asmx\" SecureService=\"SecureServices.asmx\"/></CONFIGURATION>");
            var user = new clsUser { UserID = UserID, UserName = "jdoe", Password = "s3cret", LocalMode = false, SecurityXML = "<Security><order value=\"true\"/></Security>" };
            var app = new clsApplicationObject(new ApplicationObjectCreationParams { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), User = user });
            app.LocalDataAccess.UserID = UserID;
            app.LocalDataAccess.AddUser(user);
            app.DataAccess = app.LocalDataAccess;
            user.MachineID = app.LocalDataAccess.GetMID();
            return app;
        }

        // A quote as File > New > New quote makes it and Save stores it.
        public static clsQuotation SaveNewQuote(clsApplicationObject app, string name, params string[] lines)
        {
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            var quote = new clsQuotation(tag) { QuotationName = name, ProjectName = "Jones" };
            foreach (string line in lines)
                quote.AddLineItemMaster(new clsLineItemMaster { LineItemMasterName = line, Quantity = 2 });
            Assert.True(new SimpleQuoteOperations(app).SaveQuote(quote, true, true));
            return quote;
        }

        public void Dispose()
        {
            if (m_oServer != null && !m_oServer.HasExited)
                m_oServer.Kill();
            ZALDETIA.Versioning.ApplicationVersioning.ResetServerVersioning();
            try { Directory.Delete(Folder, true); } catch (IOException) { }
        }
    }

    public class ServerJobsTests
    {
        // Save to server (Form1's save to server, NoUI as the project list's upload runs it) of a quote with a line: the server
        // numbers the quote; another installation of the dealer finds it by its number and imports it (File > Import quote,
        // the download silent as the tree's download runs it) into its own local database.
        [Fact]
        public void QuoteSavedToTheServer_IsDownloadedIntoAnotherInstallation()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject office = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(office, "Porch doors", "Patio door");
                string error = "";

                Assert.True(new QuoteServerSave(office).DoServerSave(quote, ref error, true), error);
                Assert.False(string.IsNullOrEmpty(quote.UserQuoteNumber));

                clsApplicationObject laptop = server.Installation("laptop");
                Guid found;
                using (var form = new FormImportQuote(laptop.RemoteDataAccess, laptop.LocalDataAccess, laptop.User.UserID, "", laptop.User.MachineID, laptop.User))
                {
                    form.Show();
                    foreach (Control c in form.Controls)
                        if (c is TextBox) c.Text = quote.UserQuoteNumber;
                    ((Button)form.AcceptButton).PerformClick();
                    found = form.ImportedQuote.QuotationID;
                }
                clsQuotation downloaded = new QuoteImport(laptop).DoImportQuoteAndLoadQuote(found, true, false, true, true, true);
                Assert.Equal("Porch doors", downloaded.QuotationName);
                Assert.Equal(quote.UserQuoteNumber, downloaded.UserQuoteNumber);
                Assert.Equal(quote.LastServerUpdate, downloaded.LastServerUpdate);
                Assert.Equal("Patio door", ((clsLineItemMaster)Assert.Single(downloaded.LineItemMasters)).LineItemMasterName);
            }
        }

        // File > Import quote offers the quotes related to the one imported: a child quote saved to the server names its
        // parent, and each is the other's related quote.
        [Fact]
        public void ImportedQuotesRelatedQuotes_AreTheServersParentAndChild()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject office = server.Installation("office");
                clsQuotation parent = DealerServer.SaveNewQuote(office, "Porch doors");
                clsQuotation child = DealerServer.SaveNewQuote(office, "Porch doors, service");
                child.ParentQuotes.Add(new QuoteRelationShip { ParentID = parent.QuotationID, ChildID = child.QuotationID });
                string error = "";
                Assert.True(new QuoteServerSave(office).DoServerSave(parent, ref error, true), error);
                Assert.True(new QuoteServerSave(office).DoServerSave(child, ref error, true), error);
                clsApplicationObject laptop = server.Installation("laptop");
                var related = new System.Collections.ArrayList();

                Assert.Equal(WeltaRia.WebCommon.ReturnCodes.Success, laptop.RemoteDataAccess.GetAllRelatedQuoteIDS(ref related, parent.QuotationID));
                Assert.Equal(child.QuotationID, Assert.Single(related));
                related.Clear();
                laptop.RemoteDataAccess.GetAllRelatedQuoteIDS(ref related, child.QuotationID);
                Assert.Equal(parent.QuotationID, Assert.Single(related));
            }
        }

        // An order: the server takes it as pending, and its answer, a message for the user, moves the quote to Ordered in the
        // local database once the client downloads and processes its messages.
        [Fact]
        public void OrderedQuote_ReadsBackAsOrdered()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject app = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(app, "Porch doors");
                string message, caption;
                int? countdown;

                Assert.True(new QuoteOrder(app).DoOrder(quote, true, out message, out caption, out countdown), message);
                Assert.Equal(QuoteStatus.PendingOrder, quote.Status);
                Assert.True(new SimpleQuoteOperations(app).SaveQuote(quote, true, true));

                Assert.True(new DownloadMessagesForQuote(quote.QuotationID, app).DownloadMessages());
                new ProcessMessagesForQuote(quote.QuotationID, app).ProcessMessages();
                Assert.Equal(QuoteStatus.Ordered, app.LocalDataAccess.GetQuoteStatus(quote.QuotationID));
            }
        }

        // The server away: the save is refused with the network message, and the quote keeps its state.
        [Fact]
        public void SaveRefusedWhileTheServerIsAway_LeavesTheQuoteAsItWas()
        {
            using (var server = new DealerServer())
            {
                clsApplicationObject app = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(app, "Porch doors");
                string error = "";

                Assert.False(new QuoteServerSave(app).DoServerSave(quote, ref error, true));
                Assert.False(string.IsNullOrEmpty(error));
                clsQuotation stored = app.LocalDataAccess.LoadQuote(quote.QuotationID, true, false);
                Assert.True(string.IsNullOrEmpty(stored.UserQuoteNumber));
                Assert.Equal(QuoteStatus.None, stored.Status);
            }
        }
    }
}
