/*
 * Defines the message passed across the remoting link and the client-side object that receives it.
 * A CommArgs carries either text or bytes, plus sender, type and relay targets. CommServerToClient
 * lives on the client and is handed to the server as a callback, and it re-raises each incoming
 * CommArgs as its CommServerToClientEvent for client code.
 */
using System;

namespace MultiSite
{
    /// <summary>
    /// Serializable so instances are copied by value across the remoting channel rather than
    /// proxied.
    /// </summary>
    [Serializable]
    public class CommArgs
    {
        public enum MessageTypeEnum : int { Ping, PlainText, SerializedSqlRecords }
        private string m_sValue;
        private string m_sSenderID;
        private MessageTypeEnum m_oMessageType;
        private byte[] m_bArray;
        private bool m_RequestConfirmation;
        private string m_sRelayToTargets;

        public string SenderID
        {
            set { m_sSenderID = value; }
            get { return m_sSenderID; }
        }

        public string Value
        {
            set { m_sValue = value; }
            get
            {
                return m_sValue;
            }
        }

        public byte[] ByteArray
        {
            set { m_bArray = value; }
            get
            {
                return m_bArray;
            }
        }

        public MessageTypeEnum MessageType
        {
            set { m_oMessageType = value; }
            get { return m_oMessageType; }
        }

        public bool RequestConfirmation
        {
            set { m_RequestConfirmation = value; }
            get { return m_RequestConfirmation; }
        }

        public string RelayTargets
        {
            set { m_sRelayToTargets = value; }
            get
            {
                return m_sRelayToTargets;
            }
        }

        /// <summary>
        /// The string overload fills only Value, leaving ByteArray null; RequestConfirmation stays
        /// false unless set through its property.
        /// </summary>
        public CommArgs(MessageTypeEnum type, string Value, string sSenderID, string RelayTargets)
        {
            m_sValue = Value;
            m_sSenderID = sSenderID;
            m_oMessageType = type;
            m_sRelayToTargets = RelayTargets;
        }

        /// <summary>
        /// Byte payload overload; Value stays null here.
        /// </summary>
        public CommArgs(MessageTypeEnum type, byte[] Value, string sSenderID, string RelayTargets)
        {
            m_bArray = Value;
            m_sSenderID = sSenderID;
            m_oMessageType = type;
            m_sRelayToTargets = RelayTargets;
        }
    }

    /// <summary>
    /// Deriving from MarshalByRefObject makes the server call this client-side instance through a
    /// proxy instead of a copy.
    /// </summary>
    public class CommServerToClient : MarshalByRefObject
    {
        public event RemotingCommEventHandler CommServerToClientEvent;
        public CommServerToClient()
        {
        }

        public void MessageToClient(string Message)
        {
            // Wraps plain text as a PlainText message from sender "server" with no relay targets.
            if (CommServerToClientEvent != null)
                CommServerToClientEvent(new CommArgs(CommArgs.MessageTypeEnum.PlainText, Message, "server", ""));
        }

        // when the client gets this message it raises an event allowing an exe to 
        // handle the reception of the message
        [System.Runtime.Remoting.Messaging.OneWay]
        public void HandleToClient(CommArgs e)
        {
            // Because the method is one-way, the remote caller does not wait for the event
            // handlers to finish and gets no exception back from them.
            if (CommServerToClientEvent != null)
                CommServerToClientEvent(e);
        }
    }
}
