using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.Remoting.Channels;
using System.Threading;
using MultiSite;
using Xunit;

namespace Suite.Tests
{
    public class MultiSiteTests
    {
        private static string NewFolder()
        {
            string dir = Path.Combine(Path.GetTempPath(), "multisite-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        // A site server and a client on this machine: the client's message reaches the server, the server's the
        // client, and a message the client addresses to a client is relayed through the server.
        [Fact]
        public void MessagesTravelBetweenSitesOverTheRemotingChannel()
        {
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            string dir = NewFolder();
            try
            {
                File.WriteAllText(Path.Combine(dir, "RemotingServer.config"), "<RemotingServer><setting port=\"" + port + "\" /></RemotingServer>");
                File.WriteAllText(Path.Combine(dir, "RemotingClient.config"),
                    "<RemotingClient><setting serverport=\"" + port + "\" /><setting clientid=\"east\" /></RemotingClient>");
                var server = new RemotingServer(dir);
                string registered = null, atServer = null, atClient = null;
                var received = new AutoResetEvent(false);
                server.OnClientRegistered += id => registered = id;
                server.OnMessageReceived += e => atServer = e.SenderID + ":" + e.Value;
                var client = new RemotingClient(dir);
                client.OnMessageReceived += e => { atClient = e.Value; received.Set(); };

                Assert.True(client.SendMessageToServer(CommArgs.MessageTypeEnum.PlainText, "hello", ""));
                Assert.Equal("east", registered);
                Assert.Equal("east:hello", atServer);

                server.SendMessageToClients("east", CommArgs.MessageTypeEnum.PlainText, "welcome");
                Assert.True(received.WaitOne(5000));
                Assert.Equal("welcome", atClient);

                client.SendMessageToClients("east", CommArgs.MessageTypeEnum.PlainText, "relayed");
                Assert.True(received.WaitOne(5000));
                Assert.Equal("relayed", atClient);
            }
            finally
            {
                // The sites' channels stop listening, so the test's domain can be unloaded.
                foreach (IChannel channel in ChannelServices.RegisteredChannels)
                    ChannelServices.UnregisterChannel(channel);
                Directory.Delete(dir, true);
            }
        }

        // Global.config's sync tables: keys, flags, excluded fields, and the tables that refer to each (unless a
        // table asks not to sync its references).
        [Fact]
        public void GlobalConfigListsTheSyncTablesAndWhoRefersToThem()
        {
            string dir = NewFolder();
            try
            {
                File.WriteAllText(Path.Combine(dir, "Global.config"),
                    "<Global><Tables>" +
                    "<Table name=\"Shipments\" pk=\"ShipmentID\" />" +
                    "<Table name=\"Branches\" pk=\"BranchID\" static=\"1\" syncreferences=\"false\" />" +
                    "<Table name=\"ShipmentItems\" pk=\"ShipmentID,ItemID\" junction=\"true\" maptable=\"MultiSiteShipmentItems\">" +
                    "<ForeignKeys><ForeignKey table=\"Shipments\" field=\"ShipmentID\" /><ForeignKey table=\"Branches\" field=\"BranchID\" /></ForeignKeys>" +
                    "<ExcludeFields><ExcludeField field=\"PrintedDate\" /></ExcludeFields></Table>" +
                    "</Tables><ErrorLog /></Global>");

                var config = new MultiSite.Configuration(dir);

                SyncTable items = config.SyncTables.GetSyncTable("ShipmentItems");
                Assert.True(items.IsJunction);
                Assert.Equal(new[] { "ShipmentID", "ItemID" }, items.PrimaryKeyList);
                Assert.True(items.IsGlobalMapped());
                Assert.Equal("Shipments", items.ForeignKeysReversed["ShipmentID"]);
                Assert.Equal(new[] { "PrintedDate" }, items.ExcludeFields);
                Assert.Equal(new[] { "ShipmentItems" }, config.SyncTables.GetSyncTable("Shipments").References);
                Assert.Empty(config.SyncTables.GetSyncTable("Branches").References);
                Assert.True(config.SyncTables.GetSyncTable("Branches").Static);
                Assert.False(config.SyncTables.GetSyncTable("Shipments").IsGlobalMapped());
                Assert.Null(config.SyncTables.GetSyncTable("Vendors"));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        // A queued sync as it travels to the other site: serialized, zipped with the password, and read back whole.
        [Fact]
        public void AQueuedSyncTravelsZippedAndIsReadBackWhole()
        {
            var args = new AddToSyncQueueArgs(SyncType.SingleField, "east", "main", SyncDirection.Outgoing);
            args.Table = "Shipments";
            args.AddPrimaryKeyValue("ShipmentID", "42");
            args.SingleFieldName = "Status";
            args.SingleFieldValue = "Loaded";
            args.LockOption = LockOptions.Lock;
            args.SerializedRecords = "<document><Shipments><ShipmentID>42</ShipmentID></Shipments></document>";

            byte[] zipped = DataTransferHelper.GetZippedString(args.Serialize(), "secret");
            var read = new AddToSyncQueueArgs();
            read.LoadSerialization(DataTransferHelper.GetUnZippedString(zipped, "secret"));

            Assert.Equal(SyncType.SingleField, read.SyncType);
            Assert.Equal("east", read.DestinationMachine);
            Assert.Equal("main", read.SourceMachine);
            Assert.Equal("Shipments", read.Table);
            Assert.Equal("42", read.PrimaryKeyValues["ShipmentID"]);
            Assert.Equal("Status", read.SingleFieldName);
            Assert.Equal("Loaded", read.SingleFieldValue);
            Assert.Equal(LockOptions.Lock, read.LockOption);
            Assert.Equal(args.SerializedRecords, read.SerializedRecords);
        }

        // A row with a key of two fields is read back with both of its key values.
        [Fact]
        public void AQueuedSyncKeepsEveryKeyOfItsRow()
        {
            var args = new AddToSyncQueueArgs(SyncType.Normal, "east", "main", SyncDirection.Outgoing);
            args.Table = "ShipmentItems";
            args.AddPrimaryKeyValue("ShipmentID", "42");
            args.AddPrimaryKeyValue("ItemID", "7");

            var read = new AddToSyncQueueArgs();
            read.LoadSerialization(args.Serialize());

            Assert.Equal(new[] { "ShipmentID=42", "ItemID=7" }, read.PrimaryKeyValues.Select(p => p.Key + "=" + p.Value).ToArray());
        }
    }
}
