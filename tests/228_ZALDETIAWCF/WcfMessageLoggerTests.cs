using System;
using System.Linq;
using System.Net;
using System.ServiceModel.Channels;
using Common.Logging;
using Common.Logging.Simple;
using Xunit;
using ZALDETIA.WCF;

namespace Suite.Tests
{
    public class WcfMessageLoggerTests
    {
        private static readonly CapturingLoggerFactoryAdapter Captured = SetUpLogging();

        private static CapturingLoggerFactoryAdapter SetUpLogging()
        {
            // The service's logging configuration, before the first logger is made: everything, kept to be read.
            var adapter = new CapturingLoggerFactoryAdapter();
            LogManager.Adapter = adapter;
            return adapter;
        }

        private static Message Request(string address, bool webOperation)
        {
            Message request = Message.CreateMessage(MessageVersion.Soap12WSAddressing10, "GetQuote", "quote 17");
            request.Headers.To = new Uri(address);
            var http = new HttpRequestMessageProperty { Method = "POST" };
            http.Headers["X-Dealer"] = "Oak";
            request.Properties[HttpRequestMessageProperty.Name] = http;
            if (webOperation)
                request.Properties["HttpOperationName"] = "GetQuote";
            return request;
        }

        // A web request is logged with its method, address, headers and body, the request still reads after that, and
        // its reply is logged with the status; the address is what ties the two together.
        [Fact]
        public void ARequestAndItsReplyAreLogged()
        {
            Captured.Clear();
            var inspector = new WcfMessageLogger();
            Message request = Request("http://127.0.0.1:8731/quotes/GetQuote", true);
            object correlation = inspector.AfterReceiveRequest(ref request, null, null);
            Assert.Equal(new Uri("http://127.0.0.1:8731/quotes/GetQuote"), correlation);
            string logged = Captured.LastEvent.RenderedMessage;
            Assert.Contains("POST http://127.0.0.1:8731/quotes/GetQuote", logged);
            Assert.Contains("X-Dealer: Oak", logged);
            Assert.Contains("quote 17", logged);
            Assert.Equal("quote 17", request.GetBody<string>());

            Message reply = Message.CreateMessage(MessageVersion.Soap12WSAddressing10, "GetQuoteResponse", "ok");
            reply.Properties[HttpResponseMessageProperty.Name] = new HttpResponseMessageProperty { StatusCode = HttpStatusCode.OK };
            inspector.BeforeSendReply(ref reply, correlation);
            Assert.Contains("Response to request to http://127.0.0.1:8731/quotes/GetQuote:" + Environment.NewLine + "200 OK", Captured.LoggerEvents.Last().RenderedMessage);
        }

        // A request that is no web operation is not logged, and a reply to the service's own .svc address neither.
        [Fact]
        public void NonWebRequestsAndServiceRootRepliesAreNotLogged()
        {
            Captured.Clear();
            var inspector = new WcfMessageLogger();
            Message request = Request("http://127.0.0.1:8731/Quote.svc", false);
            object correlation = inspector.AfterReceiveRequest(ref request, null, null);
            Message reply = Message.CreateMessage(MessageVersion.None, "r", "ok");
            inspector.BeforeSendReply(ref reply, correlation);
            Assert.Empty(Captured.LoggerEvents);
        }
    }
}
