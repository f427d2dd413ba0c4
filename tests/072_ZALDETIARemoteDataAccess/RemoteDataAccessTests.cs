/*
 * Serves canned SOAP replies from an HttpListener on a free loopback port. A paradigmIP.config
 * written for each test points RemoteServer1 and the two service paths at that listener, and the
 * program's RemoteDataAccess is driven through it. The first test checks that IsQuoteLocked's
 * answer reaches the caller and that the quote and secure services each got their calls. The
 * second makes the lock check fail and checks that SaveQuote stops before any upload action.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.ApplicationConfiguration;

namespace Suite.Tests
{
    public class RemoteDataAccessTests
    {
        // The data access as the program makes it (from the configuration's RemoteServer1 and service paths, here
        // a server on this machine) finds the server alive, sets up versioning, then asks the quote service whether
        // a quote is locked: the call reaches the server with the quote's ID and the server's answer comes back.
        [Fact]
        public void CallReachesServerThroughTheDataAccess()
        {
            // Binding a TcpListener to port 0 lets the system pick a free port. It is stopped at
            // once so the HttpListener can take that port.
            var tcp = new TcpListener(IPAddress.Loopback, 0);
            tcp.Start();
            int port = ((IPEndPoint)tcp.LocalEndpoint).Port;
            tcp.Stop();
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            var requests = new List<string>();
            // Keyed by SOAP action name, each value is the inner XML of that action's Response
            // element. An action missing here makes the lookup throw inside the server loop.
            var replies = new Dictionary<string, string>
            {
                { "IsAlive", "<IsAliveResult>true</IsAliveResult>" },
                { "InitializeVersioning", "<InitializeVersioningResult>Success</InitializeVersioningResult>" },
                { "IsQuoteLocked", "<IsQuoteLockedResult>Success</IsQuoteLockedResult><LockedStatus>2</LockedStatus>" },
            };
            // The server loop runs on a pool thread. GetContext blocks until a request arrives,
            // and throws once listener.Stop runs in finally, which ends the loop.
            Task.Run(() =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext ctx;
                    try { ctx = listener.GetContext(); } catch { return; }
                    string action = ctx.Request.Headers["SOAPAction"].Trim('"').Substring("http://tempuri.org/".Length);
                    // Each entry is the request path plus its body, so the test can tell which
                    // service file received which call. The list is filled on the server thread,
                    // so it is written under a lock.
                    lock (requests) requests.Add(ctx.Request.Url.AbsolutePath + " " + new StreamReader(ctx.Request.InputStream).ReadToEnd());
                    // The reply wraps the canned result in an element named after the action plus
                    // "Response", in the tempuri.org namespace.
                    byte[] reply = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><" +
                        action + "Response xmlns=\"http://tempuri.org/\">" + replies[action] + "</" + action + "Response></soap:Body></soap:Envelope>");
                    ctx.Response.ContentType = "text/xml; charset=utf-8";
                    // The length is taken from the UTF-8 bytes, not from the string.
                    ctx.Response.ContentLength64 = reply.Length;
                    ctx.Response.OutputStream.Write(reply, 0, reply.Length);
                    ctx.Response.Close();
                }
            });
            string dir = Path.Combine(Path.GetTempPath(), "rda-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                new ZALDETIA.CommonLibrary.Security.Encryption().Encrypt("<CONFIGURATION/>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:" + port +
                    "/\" QuoteService=\"quoteservice.asmx\" SecureService=\"secureservices.asmx\"/></CONFIGURATION>");
                var rda = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(new clsApplicationConfiguration(dir), new ZALDETIA.User.clsUser());
                Guid quoteID = Guid.NewGuid();
                int status = 0;

                // The result code is read from IsQuoteLockedResult, and LockedStatus is written
                // into status: Success and 2 here.
                Assert.Equal(ReturnCodes.Success, rda.IsQuoteLocked(quoteID, ref status));
                Assert.Equal(2, status);
                // The path stays lower case as configured, and the quote's Guid appears in the
                // body inside a QuoteID element.
                Assert.Contains(requests, r => r.StartsWith("/quoteservice.asmx ") && r.Contains("<QuoteID>" + quoteID + "</QuoteID>"));
                // Versioning is set up through the secure service path, not the quote service.
                Assert.Contains(requests, r => r.StartsWith("/secureservices.asmx ") && r.Contains("<InitializeVersioning"));
            }
            finally
            {
                // Stopping the listener makes the blocked GetContext throw, ending the server
                // task.
                listener.Stop();
                Directory.Delete(dir, true);
            }
        }

        // A save whose lock check fails on the server uploads nothing and hands back the lock check's answer, so the
        // user is not told that the quote was saved.
        [Fact]
        public void SaveReportsAFailedLockCheckAndUploadsNothing()
        {
            var tcp = new TcpListener(IPAddress.Loopback, 0);
            tcp.Start();
            int port = ((IPEndPoint)tcp.LocalEndpoint).Port;
            tcp.Stop();
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            var actions = new List<string>();
            var replies = new Dictionary<string, string>
            {
                { "IsAlive", "<IsAliveResult>true</IsAliveResult>" },
                { "InitializeVersioning", "<InitializeVersioningResult>Success</InitializeVersioningResult>" },
                { "IsQuoteLocked", "<IsQuoteLockedResult>ServerError</IsQuoteLockedResult><LockedStatus>0</LockedStatus>" },
            };
            Task.Run(() =>
            {
                while (listener.IsListening)
                {
                    HttpListenerContext ctx;
                    try { ctx = listener.GetContext(); } catch { return; }
                    string action = ctx.Request.Headers["SOAPAction"].Trim('"').Substring("http://tempuri.org/".Length);
                    lock (actions) actions.Add(action);
                    string result;
                    // For an action missing from replies, TryGetValue leaves result null, and
                    // concatenating null yields an empty Response element. Unexpected calls still
                    // get a well-formed envelope.
                    replies.TryGetValue(action, out result);
                    byte[] reply = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><" +
                        action + "Response xmlns=\"http://tempuri.org/\">" + result + "</" + action + "Response></soap:Body></soap:Envelope>");
                    ctx.Response.ContentType = "text/xml; charset=utf-8";
                    ctx.Response.ContentLength64 = reply.Length;
                    ctx.Response.OutputStream.Write(reply, 0, reply.Length);
                    ctx.Response.Close();
                }
            });
            string dir = Path.Combine(Path.GetTempPath(), "rda-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                new ZALDETIA.CommonLibrary.Security.Encryption().Encrypt("<CONFIGURATION/>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:" + port +
                    "/\" QuoteService=\"quoteservice.asmx\" SecureService=\"secureservices.asmx\"/></CONFIGURATION>");
                var rda = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(new clsApplicationConfiguration(dir), new ZALDETIA.User.clsUser());
                string xml = "";

                // ServerError is the code the lock check answered with, handed back by SaveQuote
                // as its own result.
                Assert.Equal(ReturnCodes.ServerError, rda.SaveQuote(new ZALDETIA.CommonLibrary.Quotation.clsQuotation(), ref xml, new LineItemMasterHashCodeList(), false));
                Assert.Contains("IsQuoteLocked", actions);
                // Upload actions are matched by prefix, so any variant of these names counts.
                Assert.DoesNotContain(actions, a => a.StartsWith("InsertCompressedMessagesNQuotes") || a.StartsWith("SaveCompressed"));
            }
            finally
            {
                listener.Stop();
                Directory.Delete(dir, true);
            }
        }
    }
}
