/*
 * Checks the remoted SQL data access client against an in-process fake server built on RealProxy.
 * Each client test builds a client without running its constructor and puts the fake's transparent
 * proxy and a lock object into its private fields. It then sets the auth status in the call
 * context, calls client methods, and checks which calls reached the fake. The last test calls the
 * private static remoting configuration generator by reflection and parses its XML to read the
 * server formatter's settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Runtime.Serialization;
using System.Xml;
using WeltaRia.WebCommon;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccessSQL;

namespace Suite.Tests
{
    public class SchemaAndClientQueryTests
    {
        // Stands in for the remote server: records the names of the calls it gets and answers
        // with the values given for them.
        private class FakeServer : RealProxy
        {
            /// <summary>
            /// Method names in arrival order; the first test compares the whole list, so both order
            /// and count of calls matter there.
            /// </summary>
            public readonly List<string> Calls = new List<string>();
            public readonly Dictionary<string, object> Answers = new Dictionary<string, object>();

            public FakeServer() : base(typeof(IRemotedDataAccess)) { }

            public override IMessage Invoke(IMessage msg)
            {
                IMethodCallMessage call = (IMethodCallMessage)msg;
                Calls.Add(call.MethodName);
                // A method with no entry leaves answer at null, so it is answered with a null
                // return value.
                Answers.TryGetValue(call.MethodName, out object answer);
                // No out arguments (null, 0); the call's logical call context goes back with the
                // reply.
                return new ReturnMessage(answer, null, 0, call.LogicalCallContext, call);
            }
        }

        // A client whose connection to the server is already made, as InitializeRemoteComponent
        // leaves it.
        private static RemotedDataAccessSQL ConnectedClient(FakeServer server)
        {
            // GetUninitializedObject runs no constructor and no field initializer, so every field
            // starts at null or zero; the next two lines set the fields these tests need.
            RemotedDataAccessSQL client = (RemotedDataAccessSQL)FormatterServices.GetUninitializedObject(typeof(RemotedDataAccessSQL));
            // The uninitialized client has no lock object of its own, so a fresh one is planted
            // here.
            typeof(RemotedDataAccessSQL).GetField("m_oInitializeLocker", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(client, new object());
            // The transparent proxy has the IRemotedDataAccess type given in FakeServer's
            // constructor, and every call on it goes to FakeServer.Invoke.
            typeof(RemotedDataAccessSQL).GetField("m_oDataAccess", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(client, server.GetTransparentProxy());
            return client;
        }

        [Fact]
        public void PKTestTemplateCallsReachTheServerWhenTheTokenIsValid()
        {
            FakeServer server = new FakeServer();
            server.Answers["PKTestTemplateNameUnique"] = true;
            RemotedDataAccessSQL client = ConnectedClient(server);

            // The status is set on the call context before the calls and read from it during them;
            // Sucess is spelled as the enum member is.
            CallContext.SetData("RemotedDataAccessAuthStatus", RemotedDataAccessAuthStatus.Sucess);
            try
            {
                Assert.True(client.PKTestTemplateNameUnique("Sliding door", 0, PKAutomationTemplateTypeEnum.PKTestBed));
                client.SavePKTestTemplateActiveStatus(new Dictionary<int, bool> { [7] = false });
            }
            finally
            {
                // Freed in finally so a failed assertion does not leave the status behind for
                // later code on the same thread.
                CallContext.FreeNamedDataSlot("RemotedDataAccessAuthStatus");
            }

            Assert.Equal(new[] { "PKTestTemplateNameUnique", "SavePKTestTemplateActiveStatus" }, server.Calls);
        }

        [Fact]
        public void ForcedSaveSendsALineWhoseHashHasNotChanged()
        {
            FakeServer server = new FakeServer();
            // The client reads this answer as the hash code type version, given here as the UTF8
            // member's int value.
            server.Answers["GetQuoteHashCodeTypeVersion"] = (int)QuoteHashCodeTypeVersion.UTF8;
            server.Answers["AddSmartLineItemMaster"] = true;
            RemotedDataAccessSQL client = ConnectedClient(server);
            // A unique temp folder per run, so the configuration made next starts from an empty
            // folder.
            string folder = Path.Combine(Path.GetTempPath(), "rq" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            clsApplicationConfiguration appConfig = new clsApplicationConfiguration(folder, true);
            // AppConfig is declared on ARemoteDataAccessSQL and is set by reflection, because the
            // uninitialized client never had it set.
            typeof(ARemoteDataAccessSQL).GetProperty("AppConfig").SetValue(client, appConfig);

            // A line stored as it is now: its stored hash equals the one computed from it.
            clsLineItemMaster line = new clsLineItemMaster();
            // The hash is computed with the same UploadCustomerPricing setting and UTF8 version
            // that the save call uses.
            line.GenerateStandardHashCodes(line.GetSerialization(appConfig.UploadCustomerPricing, true, false), QuoteHashCodeTypeVersion.UTF8);
            // Copying the computed hash into the stored one makes the two equal, so only the
            // forced flag can make the client send the line.
            line.LineItemMasterHashCode.HashCode = line.HashCode;

            CallContext.SetData("RemotedDataAccessAuthStatus", RemotedDataAccessAuthStatus.Sucess);
            try
            {
                // The fourth argument, true, is the forced save.
                Assert.True(client.AddSmartLineItemMaster(Guid.NewGuid(), line, Guid.NewGuid(), true, null, null, QuoteHashCodeTypeVersion.UTF8));
            }
            finally
            {
                CallContext.FreeNamedDataSlot("RemotedDataAccessAuthStatus");
            }

            // Contains rather than Equal, because the hash version query may be recorded as a call
            // too.
            Assert.Contains("AddSmartLineItemMaster", server.Calls);
        }

        [Fact]
        public void ServerRemotingConfigurationKeepsTheBinaryFormatterAtLowTypeFiltering()
        {
            // The generator is private and static, so it is found with NonPublic | Static and
            // invoked with a null target.
            MethodInfo generate = typeof(RemotedDataAccessSQL).GetMethod("GenerateRemotingConfigurationTempFileContent", BindingFlags.NonPublic | BindingFlags.Static);
            // The arguments are true for the server side, the default server configuration and a
            // connection string.
            string content = (string)generate.Invoke(null, new object[] { true, new FENMERORemotingConfiguration(FENMERORemotingConfiguration.DEFAULT_SERVER), "Data Source=db;Initial Catalog=Paradigm" });

            XmlDocument config = new XmlDocument();
            config.LoadXml(content);
            // The "//" path finds the first formatter under any serverProviders element; if there
            // is none the result is null and GetAttribute throws, which fails the test.
            XmlElement formatter = (XmlElement)config.SelectSingleNode("//serverProviders/formatter");

            Assert.Equal("binary", formatter.GetAttribute("ref"));
            Assert.Equal("Low", formatter.GetAttribute("typeFilterLevel"));
        }
    }
}
