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
        // Serves one SOAP reply on 127.0.0.1 to the call made and hands back the request it got.
        private static string Serve(string body, System.Action<string> call)
        {
            var tcp = new TcpListener(IPAddress.Loopback, 0);
            tcp.Start();
            int port = ((IPEndPoint)tcp.LocalEndpoint).Port;
            tcp.Stop();
            var listener = new HttpListener();
            string url = "http://127.0.0.1:" + port + "/";
            listener.Prefixes.Add(url);
            listener.Start();
            var server = Task.Run(() =>
            {
                var ctx = listener.GetContext();
                string request = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                byte[] reply = Encoding.UTF8.GetBytes(
                    "<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body>" +
                    body + "</soap:Body></soap:Envelope>");
                ctx.Response.ContentType = "text/xml; charset=utf-8";
                ctx.Response.ContentLength64 = reply.Length;
                ctx.Response.OutputStream.Write(reply, 0, reply.Length);
                ctx.Response.Close();
                return request;
            });
            try
            {
                call(url);
                return server.Result;
            }
            finally
            {
                listener.Stop();
            }
        }

        // A call of the autoloader service proxy reaches the server at the address it is pointed at (here this machine),
        // with the session header, and the server's reply comes back as return code and out values.
        [Fact]
        public void CallReachesServerAndReplyComesBack()
        {
            string manifest = "old";
            ReturnCodes rc = ReturnCodes.SystemError;
            string request = Serve("<GetServerZippedManifestResponse xmlns=\"http://tempuri.org/\"><GetServerZippedManifestResult>Success</GetServerZippedManifestResult>" +
                "<serverManifest>manifest-42</serverManifest></GetServerZippedManifestResponse>", url =>
            {
                var proxy = new ZALDETIA.RemoteDataAccess.sAutoloader.AutoloaderServices { Url = url + "autoloaderservices.asmx" };
                proxy.ZALDETIASoapHeaderValue = new ZALDETIASoapHeader { SessionID = "session-1" };
                rc = proxy.GetServerZippedManifest(ref manifest, "pk42.zip");
            });
            Assert.Contains("<fileName>pk42.zip</fileName>", request);
            Assert.Contains("<SessionID>session-1</SessionID>", request);
            Assert.Equal(ReturnCodes.Success, rc);
            Assert.Equal("manifest-42", manifest);
        }

        // The quote service proxy (with the web methods the data access calls) reaches the server the same way; the
        // server's code for an expired session comes back as the code the data access logs in again on.
        [Fact]
        public void QuoteServiceCallReachesServer()
        {
            string output = null;
            ReturnCodes rc = ReturnCodes.Success;
            string request = Serve("<GetUserFavoriteResponse xmlns=\"http://tempuri.org/\"><GetUserFavoriteResult>InvalidSessionID</GetUserFavoriteResult>" +
                "<sOutput>fav-7</sOutput></GetUserFavoriteResponse>", url =>
                rc = new ZALDETIA.RemoteDataAccess.sQuote.QuoteService { Url = url + "quoteservice.asmx" }.GetUserFavorite("input-3", out output));

            Assert.Contains("<sInput>input-3</sInput>", request);
            Assert.Equal(ReturnCodes.InvalidSessionID, rc);
            Assert.Equal("fav-7", output);
        }
    }
}
