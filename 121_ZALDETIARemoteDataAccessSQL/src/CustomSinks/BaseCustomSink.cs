using System;
using System.Collections;
using System.IO;
using System.Reflection;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Messaging;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    /// <summary>
    /// Base of the custom channel sinks: one class serves as client sink (after the formatter, on the
    /// serialized request) and as server sink (before the formatter). A derived sink sees the request
    /// in ProcessRequest and the reply in ProcessResponse; what it puts into state on the way in it
    /// gets back on the way out.
    /// </summary>
    public abstract class BaseCustomSink : IClientChannelSink, IServerChannelSink
    {
        private object m_oNextSink;

        protected abstract void ProcessRequest(ref IMessage message, ITransportHeaders headers, ref Stream stream, ref object state);

        protected abstract void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state);

        /// <summary>
        /// Creates a sink of the configured type: through its (SinkCreationData) constructor where it has one,
        /// else its parameterless one. A sink that throws ExcludeMeException leaves the chain: the next sink stands in its place.
        /// </summary>
        internal static object Create(Type sinkType, SinkCreationData data, object nextSink)
        {
            BaseCustomSink sink;
            try
            {
                sink = (BaseCustomSink)(sinkType.GetConstructor(new[] { typeof(SinkCreationData) }) != null
                    ? Activator.CreateInstance(sinkType, data)
                    : Activator.CreateInstance(sinkType));
            }
            catch (TargetInvocationException ex) when (ex.InnerException is ExcludeMeException)
            {
                return nextSink;
            }
            sink.m_oNextSink = nextSink;
            return sink;
        }

        public IDictionary Properties => null;

        public IClientChannelSink NextChannelSink => m_oNextSink as IClientChannelSink;

        IServerChannelSink IServerChannelSink.NextChannelSink => m_oNextSink as IServerChannelSink;

        public void ProcessMessage(IMessage msg, ITransportHeaders requestHeaders, Stream requestStream,
            out ITransportHeaders responseHeaders, out Stream responseStream)
        {
            object state = null;
            ProcessRequest(ref msg, requestHeaders, ref requestStream, ref state);
            NextChannelSink.ProcessMessage(msg, requestHeaders, requestStream, out responseHeaders, out responseStream);
            ProcessResponse(msg, responseHeaders, ref responseStream, state);
        }

        public void AsyncProcessRequest(IClientChannelSinkStack sinkStack, IMessage msg, ITransportHeaders headers, Stream stream)
        {
            object state = null;
            ProcessRequest(ref msg, headers, ref stream, ref state);
            sinkStack.Push(this, state);
            NextChannelSink.AsyncProcessRequest(sinkStack, msg, headers, stream);
        }

        public void AsyncProcessResponse(IClientResponseChannelSinkStack sinkStack, object state, ITransportHeaders headers, Stream stream)
        {
            ProcessResponse(null, headers, ref stream, state);
            sinkStack.AsyncProcessResponse(headers, stream);
        }

        public Stream GetRequestStream(IMessage msg, ITransportHeaders headers) => null;

        public ServerProcessing ProcessMessage(IServerChannelSinkStack sinkStack, IMessage requestMsg, ITransportHeaders requestHeaders,
            Stream requestStream, out IMessage responseMsg, out ITransportHeaders responseHeaders, out Stream responseStream)
        {
            object state = null;
            ProcessRequest(ref requestMsg, requestHeaders, ref requestStream, ref state);
            sinkStack.Push(this, state);
            ServerProcessing processing = ((IServerChannelSink)this).NextChannelSink.ProcessMessage(sinkStack, requestMsg, requestHeaders,
                requestStream, out responseMsg, out responseHeaders, out responseStream);
            if (processing == ServerProcessing.Complete)
            {
                sinkStack.Pop(this);
                ProcessResponse(responseMsg, responseHeaders, ref responseStream, state);
            }
            return processing;
        }

        public void AsyncProcessResponse(IServerResponseChannelSinkStack sinkStack, object state, IMessage msg, ITransportHeaders headers, Stream stream)
        {
            ProcessResponse(msg, headers, ref stream, state);
            sinkStack.AsyncProcessResponse(msg, headers, stream);
        }

        public Stream GetResponseStream(IServerResponseChannelSinkStack sinkStack, object state, IMessage msg, ITransportHeaders headers) => null;
    }

    /// <summary>
    /// Client sink provider named in the remoting configuration: its customSinkType attribute names the sink class, its
    /// customData element holds the settings the sink reads.
    /// </summary>
    public class CustomClientSinkProvider : IClientChannelSinkProvider
    {
        private readonly Type m_oSinkType;
        private readonly SinkProviderData m_oData;

        public CustomClientSinkProvider(IDictionary properties, ICollection providerData)
        {
            m_oSinkType = Type.GetType((string)properties["customSinkType"], true);
            m_oData = CustomServerSinkProvider.FindCustomData(providerData);
        }

        public IClientChannelSinkProvider Next { get; set; }

        public IClientChannelSink CreateSink(IChannelSender channel, string url, object remoteChannelData)
        {
            IClientChannelSink next = Next?.CreateSink(channel, url, remoteChannelData);
            return (IClientChannelSink)BaseCustomSink.Create(m_oSinkType, new ClientSinkCreationData(m_oData, channel, url, remoteChannelData), next);
        }
    }

    /// <summary>
    /// Server sink provider named in the remoting configuration (see CustomClientSinkProvider).
    /// </summary>
    public class CustomServerSinkProvider : IServerChannelSinkProvider
    {
        private readonly Type m_oSinkType;
        private readonly SinkProviderData m_oData;

        public CustomServerSinkProvider(IDictionary properties, ICollection providerData)
        {
            m_oSinkType = Type.GetType((string)properties["customSinkType"], true);
            m_oData = FindCustomData(providerData);
        }

        public IServerChannelSinkProvider Next { get; set; }

        public void GetChannelData(IChannelDataStore channelData)
        { }

        public IServerChannelSink CreateSink(IChannelReceiver channel)
        {
            IServerChannelSink next = Next?.CreateSink(channel);
            return (IServerChannelSink)BaseCustomSink.Create(m_oSinkType, new ServerSinkCreationData(m_oData, channel), next);
        }

        internal static SinkProviderData FindCustomData(ICollection providerData)
        {
            if (providerData != null)
                foreach (SinkProviderData data in providerData)
                    if (data.Name == "customData")
                        return data;
            return new SinkProviderData("customData");
        }
    }
}
