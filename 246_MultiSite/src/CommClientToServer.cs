using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Serialization.Formatters.Binary;

namespace MultiSite
{
    public class CommClientToServer : MarshalByRefObject
    {
        /// <summary>
        /// holds all client callback references
        /// </summary>
        static readonly Dictionary<string, RemotingCommEventHandler> m_dicCallbacks = new Dictionary<string, RemotingCommEventHandler>();
        static readonly object m_oCallbacksLock = new object();
        /// <summary>
        /// add event to client -> server
        /// </summary>
        public static event RemotingCommEventHandler CommClientToServerEvent;//to server
        /// <summary>
        /// on client registered
        /// </summary>
        public static event RemotingClientRegistered OnClientRegistered;
        /// <summary>
        /// on client unregistered
        /// </summary>
        public static event RemotingClientRegistered OnClientUnRegistered;
        /// <summary>
        /// all clients use for sending messages to the server
        /// </summary>
        /// <param name="msgtype">message type</param>
        /// <param name="Message">message to send</param>
        /// <param name="ClientID">sending client ID</param>
        public void MessageToServer(CommArgs.MessageTypeEnum msgtype, string Message, string ClientID, RemotingCommEventHandler Callback, string RelayTargets)
        {
            switch (msgtype)
            {
                default:
                    if (ClientID != null && Callback != null)
                    {
                        RegisterClient(ClientID, Callback);
                    }
                    if (CommClientToServerEvent != null)
                    {
                        CommClientToServerEvent(new CommArgs(msgtype, Message, ClientID, RelayTargets));
                    }
                    break;

            }

        }
        /// <summary>
        /// all clients use for sending binary messages to the server
        /// </summary>
        /// <param name="msgtype">message type</param>
        /// <param name="Message">message to send</param>
        /// <param name="ClientID">sending client ID</param>
        public void MessageToServer(CommArgs.MessageTypeEnum msgtype, byte[] Message, string ClientID, RemotingCommEventHandler Callback, string RelayTargets)
        {
            
            switch (msgtype)
            {
                default:
                    if (ClientID != null && Callback != null)
                    {
                        RegisterClient(ClientID, Callback);
                    }
                    if (CommClientToServerEvent != null)
                    {
                        CommClientToServerEvent(new CommArgs(msgtype, Message, ClientID, RelayTargets));
                    }
                    break;

            }
        }
        /// <summary>
        /// register the client for communication. call is usually automated internally
        /// </summary>
        /// <param name="ClientID">client ID</param>
        /// <param name="Callback">delegate method to call back to the client</param>
        /// <returns></returns>
        public bool RegisterClient(string ClientID, RemotingCommEventHandler Callback)
        {
            lock (m_oCallbacksLock)
            {
                if (m_dicCallbacks.ContainsKey(ClientID))
                {
                    m_dicCallbacks[ClientID] = Callback;
                    return true;
                }
                m_dicCallbacks.Add(ClientID, Callback);
            }
            if (OnClientRegistered != null)
            {
                OnClientRegistered(ClientID);
            }
            return true;
        }
        /// <summary>
        /// unregister handle for the client
        /// </summary>
        /// <param name="ClientID">client ID</param>
        /// <returns></returns>
        public bool UnRegisterClient(string ClientID)
        {
            bool bRemoved;
            lock (m_oCallbacksLock)
            {
                bRemoved = m_dicCallbacks.Remove(ClientID);
            }
            if (bRemoved)
            {
                if (OnClientUnRegistered != null)
                {
                    OnClientUnRegistered(ClientID);
                }
                return true;
            }
            return false;
        }
        /// <summary>
        /// get the callback delegate by client ID
        /// </summary>
        /// <param name="ClientID">client ID</param>
        /// <returns></returns>
        public RemotingCommEventHandler GetClientCallback(string ClientID)
        {
            lock (m_oCallbacksLock)
            {
                if (m_dicCallbacks.ContainsKey(ClientID))
                {
                    return m_dicCallbacks[ClientID];
                }
            }
            return null;
        }
        /// <summary>
        /// a copy of all clients callbacks, taken under the lock
        /// </summary>
        public Dictionary<string, RemotingCommEventHandler> ClientCallbacks { get { lock (m_oCallbacksLock) { return new Dictionary<string, RemotingCommEventHandler>(m_dicCallbacks); } } }
    }
}
