using System.Collections;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Serialization.Formatters;

namespace WeltaRia
{
	/// <summary>
	/// This class will open and close a TCP Channel to listen for calls by the Vendor that will be serialized and made in the Dealer.
	/// </summary>
	public class DealerCallbackChannel
	{
		private TcpChannel m_oChannel = null;

		public DealerCallbackChannel()
		{
		}

		public void Init()
		{
			// Open the TCP channel can configure the service protocol
			BinaryServerFormatterSinkProvider serverProv = new BinaryServerFormatterSinkProvider();
			serverProv.TypeFilterLevel = TypeFilterLevel.Low;
			BinaryClientFormatterSinkProvider clientProv = new BinaryClientFormatterSinkProvider();
			IDictionary props = new Hashtable();
			props["port"] = 0; // use any port
			props["name"] = string.Empty;
			m_oChannel = new TcpChannel(props, clientProv, serverProv);
			ChannelServices.RegisterChannel( m_oChannel, false);

		}


		public void Dispose()
		{
			if (m_oChannel != null)
            {
                try
                {
                    m_oChannel.StopListening(null);
                }
                catch { }

                try
                {
                    ChannelServices.UnregisterChannel(m_oChannel);
                }
                catch { }
            }
        }
    }
}
