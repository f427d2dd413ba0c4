using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.RemoteDataAccess.sAutoloader;

namespace Suite.Tests
{
    public class ServiceProxyTests
    {
        // A call of the autoloader service proxy reaches the server at the address it is pointed at (here this machine),
        // with the session header, and the server's reply comes back as return code and out values.
        [Fact]
        public void CallReachesServerAndReplyComesBack()
        {
            var tcp = new TcpListener(IPAddress.Loopback, 0);
            tcp.Start();
            int port = ((IPEndPoint)tcp.LocalEndpoint).Port;
            tcp.Stop();
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            string request = null;
            var server = Task.Run(() =>
            {
                var ctx = listener.GetContext();
                request = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                byte[] reply = Encoding.UTF8.GetBytes(
                    "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                    "<GetServerZippedManifestResponse xmlns=\"http://tempuri.org/\"><GetServerZippedManifestResult>Success</GetServerZippedManifestResult>" +
                    "<serverManifest>manifest-42</serverManifest></GetServerZippedManifestResponse></soap:Body></soap:Envelope>");
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.OutputStream.Write(reply, 0, reply.Length);
                ctx.Response.Close();
            });
            try
            {
                var proxy = new ZALDETIA.RemoteDataAccess.sAutoloader.AutoloaderServices { Url = "http://127.0.0.1:" + port + "/autoloaderservices.asmx" };
                proxy.ZALDETIASoapHeaderValue = new ZALDETIASoapHeader { SessionID = "session-1" };

                string manifest = "old";
                ReturnCodes rc = proxy.GetServerZippedManifest(ref manifest, "pk42.zip");

                server.Wait();
                Assert.Contains("<fileName>pk42.zip</fileName>", request);
                Assert.Contains("<SessionID>session-1</SessionID>", request);
                Assert.Equal(ReturnCodes.Success, rc);
                Assert.Equal("manifest-42", manifest);
            }
            finally
            {
                listener.Stop();
            }
        }
    }
}
