/*
 * Tests for archive column lists, the static report cache, the remoting custom sinks and the ID
 * length check in GetUsers. The client sinks are built through CustomClientSinkProvider from a
 * type name string. Their Next provider hands back a TransportSink that records the request
 * headers and body and answers with preset ones. The server sink is chained to a DispatchProvider
 * whose sink reads the call context. Headers T, S, Z and E carry the token, the auth status, the
 * compression flag and the encryption flag. The call context carries Token,
 * RemotedDataAccessAuthStatus and EncryptionKey, and tests free those slots afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Messaging;
using System.Text;
using WeltaRia.WebCommon.Encryption;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccessSQL;
using ZALDETIA.RemoteDataAccessSQL.CustomSinks;

namespace Suite.Tests
{
    public class RemoteDataAccessSQLTests
    {
        [Fact]
        public void ArchiveCopyColumnListsDropTheExcludedColumnAndReadXmlColumnsAsText()
        {
            // Only Data is listed as an XML column; DataOld shares its prefix but is not listed.
            TableToArchive table = new TableToArchive { ColumnList = "[ID],[LineItemIDInt],[Data],[DataOld]", XMLColumns = new List<string> { "Data" } };

            // The exclusion ignores case, since lowercase lineitemidint drops [LineItemIDInt], and
            // the alias A is put before each remaining column.
            Assert.Equal("A.[ID],A.[Data],A.[DataOld]", table.GetColumnListWithExclusion("lineitemidint", "A"));
            // With a null alias the names stay unprefixed, and excluding ID drops only [ID], not
            // [LineItemIDInt], so the match is on the whole column name.
            Assert.Equal("[LineItemIDInt],[Data],[DataOld]", table.GetColumnListWithExclusion("ID", null));
            // Only [Data] is wrapped in CONVERT to NVARCHAR(MAX); [DataOld] is not, which again
            // shows a whole-name match.
            Assert.Equal("[ID],[LineItemIDInt],CONVERT(NVARCHAR(MAX),[Data]),[DataOld]", table.GetSelectColumnListForCopyToArchiveDatabase());
        }

        [Fact]
        public void ReportCacheKeepsTheFirstCopyOfAReportAndListsReportsByTheirOrder()
        {
            // ReportingCache is static, so what it holds outlives this test; the exact list
            // asserted below assumes nothing else in the run fills it.
            string quote = Guid.NewGuid().ToString(), lines = Guid.NewGuid().ToString();
            ReportingCache.SetCachedReportList(new ActiveReportList { new ActiveReport { ID = quote, Name = "Quote", Order = 2 }, new ActiveReport { ID = lines, Name = "Lines", Order = 1, SubReport = true } });
            // The second list reuses the Quote ID with a new name, and the test expects the first
            // copy to stay.
            ReportingCache.SetCachedReportList(new ActiveReportList { new ActiveReport { ID = quote, Name = "Quote v2", Order = 2 } });

            Assert.False(ReportingCache.CacheIsEmpty);
            // The reports come back by ascending Order, Lines (1) before Quote (2), although they
            // were added the other way round.
            Assert.Equal(new[] { "Lines", "Quote" }, ReportingCache.GetAllReports().Select(r => r.Name));
            Assert.Equal(quote, ReportingCache.GetReportByName("Quote").ID);
            Assert.Null(ReportingCache.GetReportByName("Quote v2"));
            // The cached ID is a string, and the lookup by a Guid parsed from it is expected to
            // find the same report.
            Assert.Equal("Lines", ReportingCache.GetReportById(new Guid(lines)).Name);
            // Only reports with SubReport set are returned.
            Assert.Equal(new[] { "Lines" }, ReportingCache.GetAllSubReports().Select(r => r.Name));
        }

        // The transport end of the client's sink chain: records the request headers and answers with the given ones.
        private class TransportSink : IClientChannelSink
        {
            /// <summary>
            /// Request is replaced on each call, while Reply is a single shared object, so a test
            /// can set reply headers before calling ProcessMessage.
            /// </summary>
            public ITransportHeaders Request, Reply = new TransportHeaders();
            /// <summary>
            /// ReplyBody starts empty, so tests that set no body get an empty response stream.
            /// </summary>
            public byte[] RequestBody, ReplyBody = new byte[0];
            public IDictionary Properties => null;
            public IClientChannelSink NextChannelSink => null;
            public void ProcessMessage(IMessage msg, ITransportHeaders requestHeaders, Stream requestStream, out ITransportHeaders responseHeaders, out Stream responseStream)
            {
                Request = requestHeaders;
                // Reading by Length needs a seekable stream at position 0, which is what the sinks
                // under test pass down here.
                RequestBody = new BinaryReader(requestStream).ReadBytes((int)requestStream.Length);
                responseHeaders = Reply;
                // A new MemoryStream is built on each call, so every reply starts at position 0.
                responseStream = new MemoryStream(ReplyBody);
            }
            /// <summary>
            /// The asynchronous members are stubs, because the tests only call ProcessMessage
            /// synchronously.
            /// </summary>
            public void AsyncProcessRequest(IClientChannelSinkStack sinkStack, IMessage msg, ITransportHeaders headers, Stream stream) { }
            public void AsyncProcessResponse(IClientResponseChannelSinkStack sinkStack, object state, ITransportHeaders headers, Stream stream) { }
            public Stream GetRequestStream(IMessage msg, ITransportHeaders headers) => null;
        }

        [Fact]
        public void ClientAuthenticationSinkSendsTheTokenAndTakesBackTheServersStatus()
        {
            // The sink type is named as an assembly-qualified string, and the empty ArrayList
            // means no custom data is given.
            CustomClientSinkProvider provider = new CustomClientSinkProvider(
                new Hashtable { ["customSinkType"] = "ZALDETIA.RemoteDataAccessSQL.CustomSinks.AuthenticationClientSink,  RemoteDataAccessSQL" }, new ArrayList());
            TransportSink transport = new TransportSink();
            // Next is set before CreateSink so that the created sink chains to the recording
            // transport.
            provider.Next = new TransportProvider(transport);
            IClientChannelSink sink = provider.CreateSink(null, "tcp://localhost/RDA", null);

            // The token is stored as a long, and the sink is expected to send it in the T header
            // as the string 42.
            CallContext.SetData("Token", 42L);
            sink.ProcessMessage(null, new TransportHeaders(), new MemoryStream(), out _, out _);
            Assert.Equal("42", transport.Request["T"]);
            // The preset Reply has no S header, and the status is then expected to be Sucess,
            // spelled as the enum member is.
            Assert.Equal(RemotedDataAccessAuthStatus.Sucess, CallContext.GetData("RemotedDataAccessAuthStatus"));

            // Because Reply is shared, setting S here changes only the second call's response.
            transport.Reply["S"] = ((int)RemotedDataAccessAuthStatus.InvalidToken).ToString();
            sink.ProcessMessage(null, new TransportHeaders(), new MemoryStream(), out _, out _);
            Assert.Equal(RemotedDataAccessAuthStatus.InvalidToken, CallContext.GetData("RemotedDataAccessAuthStatus"));
            // The slots are freed so this thread's call context does not carry the token or status
            // into other tests.
            CallContext.FreeNamedDataSlot("Token");
            CallContext.FreeNamedDataSlot("RemotedDataAccessAuthStatus");
        }

        private class CallMessage : IMessage
        {
            /// <summary>
            /// The message carries only a method name; the compression and encryption sinks are
            /// given this message instead of null.
            /// </summary>
            public IDictionary Properties { get; } = new Hashtable { ["__MethodName"] = "GetQuote" };
        }

        /// <summary>
        /// Compresses or decompresses a byte array. For compression the GZipStream is disposed at
        /// the end of the using block, before ToArray, so the whole gzip output is in output.
        /// </summary>
        private static byte[] GZip(byte[] data, CompressionMode mode)
        {
            MemoryStream output = new MemoryStream();
            using (GZipStream gzip = new GZipStream(mode == CompressionMode.Compress ? output : new MemoryStream(data), mode, true))
                if (mode == CompressionMode.Compress) gzip.Write(data, 0, data.Length); else gzip.CopyTo(output);
            return output.ToArray();
        }

        [Fact]
        public void ClientCompressionSinkSendsTheRequestGZippedAndUnpacksACompressedReply()
        {
            // The sink's settings are a customData node with a compressiontype child whose value
            // is the enum number as a string.
            SinkProviderData customData = new SinkProviderData("customData");
            SinkProviderData type = new SinkProviderData("compressiontype");
            type.Properties["value"] = ((int)CompressionTypes.GZip).ToString();
            customData.Children.Add(type);
            CustomClientSinkProvider provider = new CustomClientSinkProvider(
                new Hashtable { ["customSinkType"] = "ZALDETIA.RemoteDataAccessSQL.CustomSinks.CompressionClientSink,  RemoteDataAccessSQL" }, new ArrayList { customData });
            TransportSink transport = new TransportSink();
            provider.Next = new TransportProvider(transport);
            IClientChannelSink sink = provider.CreateSink(null, "tcp://localhost/RDA", null);

            // 4000 repeated characters compress well, so the compressed body is sure to be shorter
            // than the original.
            byte[] request = Encoding.UTF8.GetBytes(new string('q', 4000));
            // Z set to 1 marks the preset reply body as compressed.
            transport.Reply["Z"] = "1";
            transport.ReplyBody = GZip(Encoding.UTF8.GetBytes("reply"), CompressionMode.Compress);
            sink.ProcessMessage(new CallMessage(), new TransportHeaders(), new MemoryStream(request), out _, out Stream reply);

            Assert.Equal("1", transport.Request["Z"]);
            Assert.True(transport.RequestBody.Length < request.Length);
            // The recorded body must decompress back to the exact request bytes.
            Assert.Equal(request, GZip(transport.RequestBody, CompressionMode.Decompress));
            Assert.Equal("reply", new StreamReader(reply).ReadToEnd());
        }

        [Fact]
        public void ClientEncryptionSinkEncryptsWithTheCallsKeyAndDecryptsAnEncryptedReply()
        {
            SinkProviderData customData = new SinkProviderData("customData");
            SinkProviderData status = new SinkProviderData("encryptionstatus");
            // The encryption status is given as the enum number, OptionalEncryption here.
            status.Properties["value"] = ((int)EncryptionStatuses.OptionalEncryption).ToString();
            customData.Children.Add(status);
            CustomClientSinkProvider provider = new CustomClientSinkProvider(
                new Hashtable { ["customSinkType"] = "ZALDETIA.RemoteDataAccessSQL.CustomSinks.EncryptionClientSink,  RemoteDataAccessSQL" }, new ArrayList { customData });
            TransportSink transport = new TransportSink();
            provider.Next = new TransportProvider(transport);
            IClientChannelSink sink = provider.CreateSink(null, "tcp://localhost/RDA", null);
            byte[] key = Encoding.ASCII.GetBytes("0123456789abcdef0123456789abcdef");
            // The same Symmetric setup and key are used to build the reply and to check the
            // request, so both sides match the sink's cipher.
            Symmetric cipher = new Symmetric(Symmetric.Provider.Rijndael, true);

            // The key reaches the sink only through the call context, and the slot is freed right
            // after the call, before any assertion can fail.
            CallContext.SetData("EncryptionKey", key);
            transport.Reply["E"] = "1";
            // The reply is encrypted under the same key, and E set to 1 marks it as encrypted.
            transport.ReplyBody = cipher.Encrypt(new Data("reply"), new Data(key)).Bytes;
            sink.ProcessMessage(new CallMessage(), new TransportHeaders(), new MemoryStream(Encoding.UTF8.GetBytes("request")), out _, out Stream reply);
            CallContext.FreeNamedDataSlot("EncryptionKey");

            Assert.Equal("1", transport.Request["E"]);
            // The request body must differ from the plain bytes and decrypt back to them under the
            // call's key.
            Assert.NotEqual(Encoding.UTF8.GetBytes("request"), transport.RequestBody);
            Assert.Equal(Encoding.UTF8.GetBytes("request"), cipher.Decrypt(new Data(transport.RequestBody), new Data(key)).Bytes);
            Assert.Equal("reply", new StreamReader(reply).ReadToEnd());
        }

        // The server's dispatch end: sees the token the chain put into the call context and answers with an auth status.
        private class DispatchSink : IServerChannelSink
        {
            /// <summary>
            /// The token is captured during dispatch, which shows what the server sink put into the
            /// call context before handing the call on.
            /// </summary>
            public object Token;
            public IDictionary Properties => null;
            public IServerChannelSink NextChannelSink => null;
            public ServerProcessing ProcessMessage(IServerChannelSinkStack sinkStack, IMessage requestMsg, ITransportHeaders requestHeaders, Stream requestStream,
                out IMessage responseMsg, out ITransportHeaders responseHeaders, out Stream responseStream)
            {
                Token = CallContext.GetData("Token");
                // The status is set on the server side so that the sink can send it back in the S
                // header.
                CallContext.SetData("RemotedDataAccessAuthStatus", RemotedDataAccessAuthStatus.InvalidToken);
                responseMsg = null;
                responseHeaders = new TransportHeaders();
                responseStream = new MemoryStream();
                return ServerProcessing.Complete;
            }
            public void AsyncProcessResponse(IServerResponseChannelSinkStack sinkStack, object state, IMessage msg, ITransportHeaders headers, Stream stream) { }
            public Stream GetResponseStream(IServerResponseChannelSinkStack sinkStack, object state, IMessage msg, ITransportHeaders headers) => null;
        }

        private class DispatchProvider : IServerChannelSinkProvider
        {
            /// <summary>
            /// A single sink instance is kept so the test can read Token after the call.
            /// </summary>
            public DispatchSink Sink = new DispatchSink();
            public IServerChannelSinkProvider Next { get; set; }
            public void GetChannelData(IChannelDataStore channelData) { }
            public IServerChannelSink CreateSink(IChannelReceiver channel) => Sink;
        }

        [Fact]
        public void ServerAuthenticationSinkHandsTheTokenToTheCallAndSendsItsStatusBack()
        {
            CustomServerSinkProvider provider = new CustomServerSinkProvider(
                new Hashtable { ["customSinkType"] = "ZALDETIA.RemoteDataAccessSQL.CustomSinks.AuthenticationServerSink,  RemoteDataAccessSQL" }, null);
            DispatchProvider dispatch = new DispatchProvider();
            provider.Next = dispatch;
            IServerChannelSink sink = provider.CreateSink(null);

            TransportHeaders request = new TransportHeaders();
            // The token arrives as the string 42 and is expected in the call context as the long
            // 42, so the server sink converts it.
            request["T"] = "42";
            sink.ProcessMessage(new ServerChannelSinkStack(), null, request, new MemoryStream(), out _, out ITransportHeaders reply, out _);
            CallContext.FreeNamedDataSlot("Token");
            CallContext.FreeNamedDataSlot("RemotedDataAccessAuthStatus");

            Assert.Equal(42L, dispatch.Sink.Token);
            // The status set by the dispatch sink is expected back as its enum number in string
            // form.
            Assert.Equal(((int)RemotedDataAccessAuthStatus.InvalidToken).ToString(), reply["S"]);
        }

        [Fact]
        public void GetUsersRefusesAnIdListLongerThanTheProcedureTakesBeforeAnyDatabaseCall()
        {
            // 217 IDs with their commas are 8028 characters; no connection string is set, so any
            // database call would fail differently.
            string ids = string.Join(",", Enumerable.Range(0, 217).Select(i => Guid.NewGuid().ToString()));
            // The error must name the UserIDs parameter, which shows the length check happens
            // before any database work.
            ArgumentException error = Assert.Throws<ArgumentException>(() => new RemoteDataAccessSQL().GetUsers(false, ids));
            Assert.Equal("UserIDs", error.ParamName);
        }

        private class TransportProvider : IClientChannelSinkProvider
        {
            /// <summary>
            /// CreateSink always returns this same instance, whatever the URL is, so the test keeps
            /// a handle on the recorder it passed in.
            /// </summary>
            private readonly IClientChannelSink m_oSink;
            public TransportProvider(IClientChannelSink sink) { m_oSink = sink; }
            public IClientChannelSinkProvider Next { get; set; }
            public IClientChannelSink CreateSink(IChannelSender channel, string url, object remoteChannelData) => m_oSink;
        }
    }
}
