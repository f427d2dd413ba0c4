/*
 * Adds WCF plumbing for passing two session identifiers and for a custom HTTP transport. On the
 * client, an endpoint behavior installs an inspector that adds a ZALDETIAHeader message header
 * holding SessionID and FENMEROSessionID to every outgoing request. On the service, the same
 * inspector type reads that header and copies both values into the incoming message properties.
 * The static getters on the header class then read those properties during the operation. The
 * behavior can be built in code or from configuration through its extension element. The transport
 * classes extend the standard HTTP transport so it reports encrypt-and-sign security capabilities.
 */
using System;
using System.Reflection;
using System.Configuration;
using System.Xml;
using System.Net.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.ServiceModel.Configuration;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Proxies;
using System.Runtime.Remoting.Messaging;

namespace ZALDETIA.WCF
{
    #region ZALDETIA Header Classes

    /// <summary>
    /// Message header carrying the two session IDs as child elements named SessionID and
    /// FENMEROSessionID. Its Name and Namespace must match the pair that AfterReceiveRequest
    /// searches for.
    /// </summary>
    class ZALDETIAMessageHeaderWCF : MessageHeader
    {
        public string SessionID { get; private set; }

        public string FENMEROSessionID { get; set; }

        public ZALDETIAMessageHeaderWCF(string sessionID, string fenmeroSessionID)
        {
            this.SessionID = sessionID;
            this.FENMEROSessionID = fenmeroSessionID;
        }

        #region Overrided properties

        public override string Name { get { return "ZALDETIAHeader"; } }
        public override string Namespace { get { return "http://FENMERO/ZALDETIAHeader"; } }

        #endregion Overrided properties

        #region Overrided methods

        /// <summary>
        /// The child element names written here are the local names that ReadHeader matches on.
        /// </summary>
        protected override void OnWriteHeaderContents(XmlDictionaryWriter writer, MessageVersion messageVersion)
        {
            writer.WriteElementString("SessionID", SessionID);
            writer.WriteElementString("FENMEROSessionID", FENMEROSessionID);
        }

        #endregion Overrided methods

        #region Static methods

        /// <summary>
        /// Reads the whole header element as text and reparses it, which advances the reader past
        /// the header. Children are matched by local name in any order, and unknown ones are
        /// ignored. If both IDs come out empty the method returns null, so a header with two empty
        /// IDs is treated as absent.
        /// </summary>
        public static ZALDETIAMessageHeaderWCF ReadHeader(XmlDictionaryReader reader)
        {
            string sid = string.Empty;
            string fenmeroSid = string.Empty;
            string sReader = reader.ReadOuterXml();
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sReader);

            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.LocalName)
                    {
                        case "SessionID":
                            sid = node.InnerText;
                            break;
                        case "FENMEROSessionID":
                            fenmeroSid = node.InnerText;
                            break;
                    }
                }
            }

            if (fenmeroSid != string.Empty || sid != string.Empty)
                return new ZALDETIAMessageHeaderWCF(sid, fenmeroSid);
            return null;
        }

        /// <summary>
        /// Returns the value the dispatch inspector stored for the current operation, or an empty
        /// string if no header set it. It dereferences OperationContext.Current, which WCF sets
        /// only while an operation is running.
        /// </summary>
        public static string GetSessionID()
        {
            string sessionID = string.Empty;
            if (OperationContext.Current.IncomingMessageProperties.ContainsKey("SessionID"))
                sessionID = (string)OperationContext.Current.IncomingMessageProperties["SessionID"];

            return sessionID;
        }

        public static string GetFENMEROSessionID()
        {
            string fenmeroSessionID = string.Empty;
            if (OperationContext.Current.IncomingMessageProperties.ContainsKey("FENMEROSessionID"))
                fenmeroSessionID = (string)OperationContext.Current.IncomingMessageProperties["FENMEROSessionID"];

            return fenmeroSessionID;
        }

        #endregion Static methods
    }

    /// <summary>
    /// One inspector class serves both sides. As a client inspector it adds the header to requests;
    /// as a dispatch inspector it copies a received header into message properties. The stored IDs
    /// are used only on the client side.
    /// </summary>
    class ZALDETIAMessageHeaderWCFInspector : IDispatchMessageInspector, IClientMessageInspector
    {
        #region Fields
        private string _sessionID;
        private string _fenmeroSessionID;
        #endregion

        #region Constructor

        public ZALDETIAMessageHeaderWCFInspector(string sessionID, string fenmeroSessionID)
        {
            this.SetSessionID(sessionID, fenmeroSessionID);
        }


        #endregion Constructor

        #region Public methods

        /// <summary>
        /// Lets the owning behavior change the IDs after the inspector is installed; requests sent
        /// afterwards carry the new values.
        /// </summary>
        public void SetSessionID(string sessionID, string fenmeroSessionID)
        {
            this._sessionID = sessionID;
            this._fenmeroSessionID = fenmeroSessionID;
        }

        #endregion Public methods

        #region IDispatchMessageInspector Members

        /// <summary>
        /// If the header is missing or both of its IDs are empty, the properties keep whatever they
        /// held. Otherwise both keys are set, overwriting any earlier values. No correlation state
        /// is needed, so null is returned.
        /// </summary>
        public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext)
        {
            int headerIndex = request.Headers.FindHeader("ZALDETIAHeader", "http://FENMERO/ZALDETIAHeader");

            if (headerIndex >= 0)
            {
                ZALDETIAMessageHeaderWCF header = ZALDETIAMessageHeaderWCF.ReadHeader(request.Headers.GetReaderAtHeader(headerIndex));
                if (header == null)
                    return null;

                if (OperationContext.Current.IncomingMessageProperties.ContainsKey("SessionID"))
                    OperationContext.Current.IncomingMessageProperties["SessionID"] = header.SessionID;
                else
                    OperationContext.Current.IncomingMessageProperties.Add("SessionID", header.SessionID);

                if (OperationContext.Current.IncomingMessageProperties.ContainsKey("FENMEROSessionID"))
                    OperationContext.Current.IncomingMessageProperties["FENMEROSessionID"] = header.FENMEROSessionID;
                else
                    OperationContext.Current.IncomingMessageProperties.Add("FENMEROSessionID", header.FENMEROSessionID);
            }
            return null;
        }

        public void BeforeSendReply(ref Message reply, object correlationState)
        { }

        #endregion IDispatchMessageInspector Members

        #region IClientMessageInspector Members

        public void AfterReceiveReply(ref Message reply, object correlationState)
        { }

        public object BeforeSendRequest(ref Message request, IClientChannel channel)
        {
            // The request is copied into a buffer, allowing up to Int32.MaxValue bytes, and
            // recreated from it before the header is added. Each call adds a new header object
            // holding the IDs current at that moment.
            MessageBuffer msgbuf = request.CreateBufferedCopy(Int32.MaxValue);
            request = msgbuf.CreateMessage();

            MessageHeader newHeader = new ZALDETIAMessageHeaderWCF(_sessionID, _fenmeroSessionID);
            request.Headers.Add(newHeader);

            return null;
        }
        #endregion IClientMessageInspector Members
    }

    /// <summary>
    /// Lets the behavior be declared in a configuration file with optional sessionID and
    /// fenmeroSessionID attributes, which default to empty strings. CreateBehavior passes them to
    /// the behavior's two-argument constructor.
    /// </summary>
    class ZALDETIAHeaderInjectionBehaviorExtensionElement : BehaviorExtensionElement
    {
        #region Overrided methods
        protected override object CreateBehavior()
        {
            return new ZALDETIAHeaderInjectionBehavior(this.SessionID, this.FENMEROSessionID);
        }

        public override Type BehaviorType
        {
            get { return typeof(ZALDETIAHeaderInjectionBehavior); }
        }
        #endregion Overrided methods

        #region Properties - Config file element
        [ConfigurationProperty("sessionID", DefaultValue = "", IsRequired = false)]
        public string SessionID
        {
            get { return (string)base["sessionID"]; }
            set { base["sessionID"] = value; }
        }
        [ConfigurationProperty("fenmeroSessionID", DefaultValue = "", IsRequired = false)]
        public string FENMEROSessionID
        {
            get { return (string)base["fenmeroSessionID"]; }
            set { base["fenmeroSessionID"] = value; }
        }
        #endregion Properties - Config file element
    }


    /// <summary>
    /// Endpoint behavior that creates and installs the inspectors. It keeps the last inspector it
    /// created in m_oInspector so that SetSessionID can pass new IDs on to it.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    class ZALDETIAHeaderInjectionBehavior : Attribute, IEndpointBehavior
    {
        #region Fields
        private string _sessionID;
        private string _fenmeroSessionID;
        ZALDETIAMessageHeaderWCFInspector m_oInspector;
		#endregion

		#region Constructors -- Class definition
		public ZALDETIAHeaderInjectionBehavior(string sessionID, string fenmeroSessionID)
		{
			this._sessionID = sessionID;
			this._fenmeroSessionID = fenmeroSessionID;
		}

        [Obsolete]
        public ZALDETIAHeaderInjectionBehavior(string sessionID)
        {
            this._sessionID = sessionID;
            this._fenmeroSessionID = string.Empty;
        }

		#endregion Constructors -- Class definition

		/// <summary>
		/// Updates the stored IDs and, if an inspector already exists, that inspector too. If
		/// called before the behavior is applied, the change only reaches inspectors created later.
		/// </summary>
		public void SetSessionID(string sessionID, string fenmeroSessionID)
        {
            this._sessionID = sessionID;
            this._fenmeroSessionID = fenmeroSessionID;
            if (m_oInspector != null)
                m_oInspector.SetSessionID(this._sessionID, this._fenmeroSessionID);
		}

		#region IEndpointBehavior Members

		/// <summary>
		/// ZALDETIAMessageHeader doesn't care at this point of ServiceEndPoint and AddBindingParameters
		/// </summary>
		/// <param name="endpoint"></param>
		/// <param name="bindingParameters"></param>
		public void AddBindingParameters(ServiceEndpoint endpoint, BindingParameterCollection bindingParameters)
		{}

        /// <summary>
        /// Creates one client inspector for this client runtime and keeps it in the field.
        /// </summary>
        public void ApplyClientBehavior(ServiceEndpoint endpoint, ClientRuntime clientRuntime)
		{         
            // Dynamically add the client inspector
            m_oInspector = new ZALDETIAMessageHeaderWCFInspector(_sessionID, _fenmeroSessionID);
            clientRuntime.MessageInspectors.Add(m_oInspector);
		}

        /// <summary>
        /// Adds a new inspector to every endpoint on the channel dispatcher, not only the one being
        /// configured. m_oInspector ends up referring to the last one created, so SetSessionID
        /// updates only that one.
        /// </summary>
        public void ApplyDispatchBehavior(ServiceEndpoint endpoint, EndpointDispatcher endpointDispatcher)
		{
            // Dynamically add the server inspector
            ChannelDispatcher channelDisp = endpointDispatcher.ChannelDispatcher;

            if (channelDisp != null)
            {
                foreach (EndpointDispatcher epDisp in channelDisp.Endpoints)
                {
                    m_oInspector = new ZALDETIAMessageHeaderWCFInspector(_sessionID, _fenmeroSessionID);
                    epDisp.DispatchRuntime.MessageInspectors.Add(m_oInspector);
                }
            }			
		}

        public void Validate(ServiceEndpoint endpoint)
		{}

		#endregion IEndpointBehavior Members
	}
    #endregion ZALDETIA header

    #region ZALDETIA HTTPS Custom binding over proxy

    /// <summary>
    /// HTTP transport binding element that answers requests for ISecurityCapabilities with
    /// HttpsViaProxySecurityCapabilities and passes every other property request to the base class.
    /// Clone uses the copy constructor so that copies keep the derived type and its behavior.
    /// </summary>
    class HttpsViaProxyTransportBindingElement : HttpTransportBindingElement
    {
        public HttpsViaProxyTransportBindingElement()
            : base()
        {
        }

        internal HttpsViaProxyTransportBindingElement(HttpsViaProxyTransportBindingElement elementToBeCloned)
            : base(elementToBeCloned)
        {
        }

        public override T GetProperty<T>(BindingContext context)
        {
            if (typeof(T) == typeof(ISecurityCapabilities))
            {
                return (T)(object)new HttpsViaProxySecurityCapabilities();
            }
            return base.GetProperty<T>(context);
        }

        public override BindingElement Clone()
        {
            return new HttpsViaProxyTransportBindingElement(this);
        }

        public XmlElement GetTransportTokenAssertion()
        {
            // No policy assertion is returned for a custom transport (not system provided)
            return null;
        }
    }

    /// <summary>
    /// Reports encrypt-and-sign protection for both requests and responses, and server
    /// authentication. It reports no client authentication and no client Windows identity.
    /// </summary>
    class HttpsViaProxySecurityCapabilities : ISecurityCapabilities
    {

        public ProtectionLevel SupportedRequestProtectionLevel
        {
            get { return ProtectionLevel.EncryptAndSign; }
        }

        public ProtectionLevel SupportedResponseProtectionLevel
        {
            get { return ProtectionLevel.EncryptAndSign; }
        }

        public bool SupportsClientAuthentication
        {
            get { return false; }
        }

        public bool SupportsClientWindowsIdentity
        {
            get { return false; }
        }

        public bool SupportsServerAuthentication
        {
            get { return true; }
        }
    }

    /// <summary>
    /// Configuration element that lets the custom transport be used from a binding section. Both
    /// overrides supply the derived binding element type, so configured bindings get its security
    /// capabilities.
    /// </summary>
    class HttpsViaProxyTransportElement : HttpTransportElement
    {
        public override Type BindingElementType
        {
            get { return typeof(HttpsViaProxyTransportBindingElement); }
        }

        protected override TransportBindingElement CreateDefaultBindingElement()
        {
            return new HttpsViaProxyTransportBindingElement();
        }
    }


    #endregion ZALDETIA HTTPS Custom binding over proxy
}
