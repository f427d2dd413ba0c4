using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using System.Xml.Linq;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.AutoloaderLib.Credentials;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.QuoteManagement;

namespace Suite.Tests
{
    public class BaseCampRunTests
    {
        /// <summary>The end point of a Unix socket, as Mono binds it: the family, then the path.</summary>
        private sealed class UnixSocketPath : EndPoint
        {
            private readonly string m_sPath;
            public UnixSocketPath(string path) { m_sPath = path; }
            public override AddressFamily AddressFamily { get { return AddressFamily.Unix; } }
            public override EndPoint Create(SocketAddress address) { return this; }
            public override SocketAddress Serialize()
            {
                byte[] path = Encoding.UTF8.GetBytes(m_sPath);
                var address = new SocketAddress(AddressFamily.Unix, path.Length + 3);
                for (int i = 0; i < path.Length; i++)
                    address[2 + i] = path[i];
                return address;
            }
        }

        // A quote the dealer saved to the server, run through BaseCamp as the README starts it: its own folder with Inputs.xml,
        // the client's installation and the credentials pipe (under Mono the socket /tmp/CoreFxPipe_NAME) that hands it the
        // user; it logs in, downloads the quote and writes Outputs.xml and the standard quote XML.
        [Fact]
        public void AQuoteSavedToTheServer_ComesOutAsTheStandardQuoteXml()
        {
            using (var server = new DealerServer())
            {
                server.Start();
                clsApplicationObject office = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(office, "Porch doors", "Patio door");
                string error = "";
                Assert.True(new QuoteServerSave(office).DoServerSave(quote, ref error, true), error);

                // The server knows the user and its group, and holds the release's version; the installation is of that version,
                // its libraries in a folder of it.
                string serverFolder = Path.Combine(server.Folder, "server"), group = Guid.NewGuid().ToString();
                File.WriteAllText(Path.Combine(serverFolder, "users.txt"), "jdoe s3cret");
                Directory.CreateDirectory(Path.Combine(serverFolder, "users"));
                File.WriteAllText(Path.Combine(serverFolder, "users", "jdoe.xml"), "<User><GroupID>" + group + "</GroupID></User>");
                Directory.CreateDirectory(Path.Combine(serverFolder, "sync"));
                File.WriteAllText(Path.Combine(serverFolder, "sync", "Groups.xml"), "<Groups><Group><GroupID>" + group + "</GroupID><Name>Dealers</Name></Group></Groups>");
                Directory.CreateDirectory(Path.Combine(serverFolder, "release"));
                File.WriteAllText(Path.Combine(serverFolder, "release", "FENMERO_App.ver"), "1.0.0.0");
                string client = Path.Combine(server.Folder, "office");
                File.WriteAllText(Path.Combine(client, "FENMERO_App.ver"), "1.0.0.0");
                Process.Start("ln", "-s \"" + AppDomain.CurrentDomain.BaseDirectory + "\" \"" + Path.Combine(client, "lib") + "\"").WaitForExit();

                string run = Path.Combine(server.Folder, "bc"), pipe = "bc" + Guid.NewGuid().ToString("N");
                Directory.CreateDirectory(run);
                File.Copy(typeof(WeltaRia.BaseCampDealerIntegration.QuoteProcessor).Assembly.Location, Path.Combine(run, "WeltaRia.BaseCampDealerIntegration.exe"));
                File.WriteAllText(Path.Combine(run, "Inputs.xml"), "<Inputs QuoteID=\"" + quote.QuotationID + "\" UserID=\"" + server.UserID +
                    "\" CurrentDirectory=\"" + client + "\" ForOnDemand=\"true\" />");
                using (var listener = new Socket(AddressFamily.Unix, SocketType.Stream, ProtocolType.Unspecified))
                {
                    listener.Bind(new UnixSocketPath("/tmp/CoreFxPipe_" + pipe));
                    listener.Listen(1);
                    Task.Run(() => {
                        using (Socket connection = listener.Accept())
                            new StreamString(new NetworkStream(connection)).WriteString(new UserInfo { UserName = "jdoe", Password = "s3cret" }.GetSerialization());
                    });
                    Process baseCamp = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(run, "WeltaRia.BaseCampDealerIntegration.exe") + "\" \"" +
                        client + "\" " + pipe) { UseShellExecute = false });
                    Assert.True(baseCamp.WaitForExit(120000));
                }
                File.Delete("/tmp/CoreFxPipe_" + pipe);

                XElement outputs = XElement.Load(Path.Combine(run, "Outputs.xml"));
                Assert.True((string)outputs.Attribute("ReturnCode") == "0", outputs.ToString());
                XElement standard = XElement.Load(Path.Combine(run, "StandardQuoteSerialization.xml"));
                Assert.Equal(quote.UserQuoteNumber, (string)standard.Element("QuoteNumber"));
                Assert.Equal(quote.QuotationID, (Guid)standard.Element("QuoteID"));
                XElement master = Assert.Single(standard.Element("LineItemMasters").Elements());
                Assert.Equal(quote.LineItemMasters[0].LineItemMasterID, (Guid)master.Element("LineItemMasterID"));
                Assert.Equal(2, (double)master.Element("Quantity"));
            }
        }
    }
}
