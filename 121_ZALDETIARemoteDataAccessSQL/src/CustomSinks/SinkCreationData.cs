/*
 * Holders passed to sink constructors. The base class keeps the provider's configuration data; the
 * client variant adds the sending channel, target URL and remote channel data, and the server
 * variant adds the receiving channel.
 */
using System.Runtime.Remoting.Channels;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    public class ClientSinkCreationData : SinkCreationData
    {
        public readonly IChannelSender Channel;
        public readonly string Url;
        public readonly object RemoteChannelData;

        public ClientSinkCreationData(SinkProviderData configurationData, IChannelSender channel, string url, object remoteChannelData)
            : base(configurationData)
        {
            Channel = channel;
            Url = url;
            RemoteChannelData = remoteChannelData;
        }
    }

    public class ServerSinkCreationData : SinkCreationData
    {
        public readonly IChannelReceiver Channel;

        public ServerSinkCreationData(SinkProviderData configurationData, IChannelReceiver channel)
            : base(configurationData)
        {
            Channel = channel;
        }
    }


    public class SinkCreationData
    {
        /// <summary>
        /// The encryption sinks read their settings from the Children entries of this object,
        /// matching on each child's Name.
        /// </summary>
        public readonly SinkProviderData ConfigurationData;

        public SinkCreationData(SinkProviderData configurationData)
        {
            ConfigurationData = configurationData;
        }
    }
}
