/*
 * Defines the contract for a remoting object that raises an event for incoming messages, exposes
 * its settings, and sends string or byte payloads to one client or a list of client IDs, plus the
 * delegate types the client-to-server class uses.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Xml.Serialization;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Serialization.Formatters.Binary;

namespace MultiSite
{
    /// <summary>
    /// unify events for all remoting server -> client objects
    /// </summary>
    public interface IRemotingObject
    {
        event MessageReceived OnMessageReceived;
        string ConnectionString { get; }
        string AppPath { get; }
        int Port { get; }
        Configuration Config { get; }
        bool SendMessageToClients(string ClientID, CommArgs.MessageTypeEnum msgtype, string Message);
        bool SendMessageToClients(List<string> ClientIDs, CommArgs.MessageTypeEnum msgtype, string Message);
        bool SendMessageToClients(string ClientID, CommArgs.MessageTypeEnum msgtype, byte[] Message);
        bool SendMessageToClients(List<string> ClientIDs, CommArgs.MessageTypeEnum msgtype, byte[] Message);

    }

    public delegate void MessageReceived(CommArgs e);
    /// <summary>
    /// Signature of the per-client callbacks stored by client ID and of the client-to-server event
    /// that receives each CommArgs.
    /// </summary>
    public delegate void RemotingCommEventHandler(CommArgs e);
    /// <summary>
    /// Receives only the client ID, on first registration or on a removal that succeeded.
    /// </summary>
    public delegate void RemotingClientRegistered(string ClientID);
    public delegate void SerializationProgress(float Progress);
    public delegate void UpdateMessageLogEventHandler(string Message);

}
