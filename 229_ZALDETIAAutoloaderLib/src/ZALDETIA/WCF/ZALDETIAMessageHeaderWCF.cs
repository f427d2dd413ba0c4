/*
 * Carries two session identifiers across WCF calls in a custom SOAP header. On the client, an
 * endpoint behavior installs an inspector that adds a header with the current identifiers to each
 * outgoing request. On the server, the same inspector type finds that header, parses it and stores
 * both values in the incoming message properties, where GetSessionID and GetFENMEROSessionID read
 * them. The behavior can be attached through configuration with its extension element. The
 * HttpsViaProxy classes define an HTTP transport that reports its own security capabilities.
 */
using System;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Dispatcher;
using System.Xml;
namespace ZALDETIA.WCF
{
    // Custom MessageHeader used in communicating
    // session ID on the client and server.
    class ZALDETIAMessageHeaderWCF : MessageHeader
    {
        public ZALDETIAMessageHeaderWCF(string sessionID, string fenmeroSessionID)
        {
            this.SessionID = sessionID;
            this.FENMEROSessionID = fenmeroSessionID;
        }

        public string SessionID { get; private set; }

        public string FENMEROSessionID { get; set; }

        public override string Name
        {
            get { return "ZALDETIAHeader"; }
        }

        public override string Namespace
        {
            get { return "http://FENMERO/ZALDETIAHeader"; }
        }

        /// <summary>
        /// Writes one child element per identifier; the element names must match the ones
        /// ReadHeader looks for.
        /// </summary>
        protected override void OnWriteHeaderContents(XmlDictionaryWriter writer, MessageVersion messageVersion)
        {
            writer.WriteElementString("SessionID", this.SessionID);
            writer.WriteElementString("FENMEROSessionID", this.FENMEROSessionID);
        }

        /// <summary>
        /// Parses the header as a string in an XmlDocument and matches children by local name, so
        /// any namespace prefix is accepted. Other elements are ignored, and a repeated element
        /// keeps its last value. Returns null when both values are empty, and the server inspector
        /// then sets no properties.
        /// </summary>
        public static ZALDETIAMessageHeaderWCF ReadHeader(XmlDictionaryReader reader)
        {
            string sessionID = String.Empty;
            string fenmeroSessionID = String.Empty;

            //We can't use XmlDictionaryReader direclty cause other parties have problem to parse the header
            string header = reader.ReadOuterXml();
            var doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(header);

            foreach (XmlNode node in doc.DocumentElement.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    if (node.LocalName == "SessionID")
                    {
                        sessionID = node.InnerText;
                    }
                    else if (node.LocalName == "FENMEROSessionID")
                    {
                        fenmeroSessionID = node.InnerText;
                    }
                }
            }
            
            if (fenmeroSessionID != string.Empty || sessionID != string.Empty)
                return new ZALDETIAMessageHeaderWCF(sessionID, fenmeroSessionID);
            else
                return null;
        }

        /// <summary>
        /// Works only inside a service operation: elsewhere OperationContext.Current is null and
        /// this lookup throws. Returns empty when the inspector stored no value for this message.
        /// </summary>
        public static string GetSessionID()
        {
            string sessionId = string.Empty;
            if (OperationContext.Current.IncomingMessageProperties.ContainsKey("SessionID"))
            {
                sessionId = (string)OperationContext.Current.IncomingMessageProperties["SessionID"];
            }
            return sessionId;
        }

        public static string GetFENMEROSessionID()
        {
            string fenmeroSessionId = string.Empty;
            if (OperationContext.Current.IncomingMessageProperties.ContainsKey("FENMEROSessionID"))
            {
                fenmeroSessionId = (string)OperationContext.Current.IncomingMessageProperties["FENMEROSessionID"];
            }
            return fenmeroSessionId;
        }
    }

    /// <summary>
    /// Serves both roles. The dispatch hook only reads the header, the client hook only writes it,
    /// and the two reply hooks do nothing.
    /// </summary>
    class ZALDETIAMessageHeaderWCFInspector : IDispatchMessageInspector, IClientMessageInspector
    {
        private string _sessionID;
        private string _fenmeroSessionID;

        public ZALDETIAMessageHeaderWCFInspector(string sessionID, string fenmeroSessionID)
        {
            SetSessionID(sessionID, fenmeroSessionID);
        }

        /// <summary>
        /// New values take effect on the next request, since BeforeSendRequest reads these fields
        /// each time it runs.
        /// </summary>
        public void SetSessionID(string sessionID, string fenmeroSessionID)
        {
            _sessionID = sessionID;
            _fenmeroSessionID = fenmeroSessionID;
        }

        // Read SessionID from the header and make it available 
        // in OperationContext. This will be called on the server.
        public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext)
        {
            // This name and namespace must equal the Name and Namespace overrides of the header
            // class; FindHeader returns -1 when the header is absent.
            int headerIndex = request.Headers.FindHeader("ZALDETIAHeader", "http://FENMERO/ZALDETIAHeader");
            if (headerIndex >= 0)
            {
                var zaldetiaHeader = ZALDETIAMessageHeaderWCF.ReadHeader(request.Headers.GetReaderAtHeader(headerIndex));

                if (zaldetiaHeader != null)
                {
                    // Overwrite-or-add replaces a property already set for this message instead of
                    // throwing on a duplicate key.
                    if (OperationContext.Current.IncomingMessageProperties.ContainsKey("SessionID"))
                        OperationContext.Current.IncomingMessageProperties["SessionID"] = zaldetiaHeader.SessionID;
                    else
                        OperationContext.Current.IncomingMessageProperties.Add("SessionID", zaldetiaHeader.SessionID);

                    if (OperationContext.Current.IncomingMessageProperties.ContainsKey("FENMEROSessionID"))
                        OperationContext.Current.IncomingMessageProperties["FENMEROSessionID"] = zaldetiaHeader.FENMEROSessionID;
                    else
                        OperationContext.Current.IncomingMessageProperties.Add("FENMEROSessionID", zaldetiaHeader.FENMEROSessionID);
                }
            }
            // No correlation state is needed, because BeforeSendReply does nothing.
            return null;
        }

        public void BeforeSendReply(ref Message reply, object correlationState)
        {
        }

        public void AfterReceiveReply(ref Message reply, object correlationState)
        {
        }

        // Insert SessionID into the header before sending request.
        // This will be called on the client.
        public object BeforeSendRequest(ref System.ServiceModel.Channels.Message request, System.ServiceModel.IClientChannel channel)
        {
            // The request is replaced by a copy taken from a buffer limited only by
            // Int32.MaxValue, and the header is added to that copy.
            MessageBuffer msgBuffer = request.CreateBufferedCopy(Int32.MaxValue);
            request = msgBuffer.CreateMessage();
            request.Headers.Add(new ZALDETIAMessageHeaderWCF(_sessionID, _fenmeroSessionID));
            return null;
        }
    }

    /// <summary>
    /// Lets configuration attach the behavior. The optional sessionID and fenmeroSessionID
    /// attributes default to empty and are handed to the behavior when it is created.
    /// </summary>
    class ZALDETIAHeaderInjectionBehaviorExtensionElement : System.ServiceModel.Configuration.BehaviorExtensionElement
    {
        protected override object CreateBehavior()
        {
            return new ZALDETIAHeaderInjectionBehavior(this.SessionID, this.FENMEROSessionID);
        }

        [System.Configuration.ConfigurationPropertyAttribute("sessionID", DefaultValue = "", IsRequired = false)]
        public string SessionID
        {
            get
            {
                return (string)base["sessionID"];
            }
            set
            {
                base["sessionID"] = value;
            }
        }

        [System.Configuration.ConfigurationPropertyAttribute("fenmeroSessionID", DefaultValue = "", IsRequired = false)]
        public string FENMEROSessionID
        {
            get
            {
                return (string)base["fenmeroSessionID"];
            }
            set
            {
                base["fenmeroSessionID"] = value;
            }
        }

        public override Type BehaviorType
        {
            get { return typeof(ZALDETIAHeaderInjectionBehavior); }
        }
    }

    [AttributeUsage(AttributeTargets.Class)]
    class ZALDETIAHeaderInjectionBehavior : Attribute, System.ServiceModel.Description.IEndpointBehavior
    {
        string _sessionID;
        string _fenmeroSessionID;
        /// <summary>
        /// Last inspector that ApplyClientBehavior or ApplyDispatchBehavior created; it stays null
        /// until one of them runs. SetSessionID forwards new values only to this inspector.
        /// </summary>
        private ZALDETIAMessageHeaderWCFInspector m_oInspector;

        public ZALDETIAHeaderInjectionBehavior(string sessionID, string fenmeroSessionID)
        {
            this._sessionID = sessionID;
            this._fenmeroSessionID = fenmeroSessionID;
        }

        /// <summary>
        /// Leaves the second identifier empty.
        /// </summary>
        [Obsolete]
        public ZALDETIAHeaderInjectionBehavior(string sessionID)
        {
            this._sessionID = sessionID;
            _fenmeroSessionID = string.Empty;
        }

        /// <summary>
        /// The stored values apply to inspectors created later; the current inspector, if there is
        /// one, is updated right away.
        /// </summary>
        public void SetSessionID(string sessionID, string fenmeroSessionID)
        {
            _sessionID = sessionID;
            _fenmeroSessionID = fenmeroSessionID;

            if (m_oInspector != null)
            {
                m_oInspector.SetSessionID(_sessionID, _fenmeroSessionID);
            }
        }

        /// <summary>
        /// Not implemented.
        /// </summary>
        public void AddBindingParameters(System.ServiceModel.Description.ServiceEndpoint endpoint,
            System.ServiceModel.Channels.BindingParameterCollection bindingParameters)
        { }

        /// <summary>
        /// Add client-side message processing.
        /// </summary>
        public void ApplyClientBehavior(System.ServiceModel.Description.ServiceEndpoint endpoint,
            System.ServiceModel.Dispatcher.ClientRuntime clientRuntime)
        {
            // The reference is replaced each time the behavior is applied, so only the newest
            // client inspector receives SetSessionID updates.
            m_oInspector = new ZALDETIAMessageHeaderWCFInspector(this._sessionID, _fenmeroSessionID);
            clientRuntime.MessageInspectors.Add(m_oInspector);
        }

        /// <summary>
        /// Add server-side message processing.
        /// </summary>
        public void ApplyDispatchBehavior(System.ServiceModel.Description.ServiceEndpoint endpoint,
            System.ServiceModel.Dispatcher.EndpointDispatcher endpointDispatcher)
        {
            // Adds a new inspector to every endpoint of the channel dispatcher, not just this one,
            // and m_oInspector ends up holding the last inspector created.
            System.ServiceModel.Dispatcher.ChannelDispatcher dispatcher = endpointDispatcher.ChannelDispatcher;
            if (dispatcher != null)
            {
                foreach (System.ServiceModel.Dispatcher.EndpointDispatcher ed in dispatcher.Endpoints)
                {
                    m_oInspector = new ZALDETIAMessageHeaderWCFInspector(this._sessionID, _fenmeroSessionID);
                    ed.DispatchRuntime.MessageInspectors.Add(m_oInspector);
                }
            }
        }

        /// <summary>
        /// Not implemented.
        /// </summary>
        public void Validate(System.ServiceModel.Description.ServiceEndpoint endpoint)
        { }

    }

	/// <summary>
	/// HTTP transport that differs only in the security capabilities GetProperty reports. Clone
	/// returns this subtype so that copies keep that behavior.
	/// </summary>
	class HttpsViaProxyTransportBindingElement : System.ServiceModel.Channels.HttpTransportBindingElement
	{
		public HttpsViaProxyTransportBindingElement() : base()
		{ }

		internal HttpsViaProxyTransportBindingElement(HttpsViaProxyTransportBindingElement elementToBeCloned) : base(elementToBeCloned)
		{ }

		/// <summary>
		/// Returns the security capabilities object when ISecurityCapabilities is requested.
		/// </summary>
		public override T GetProperty<T>(System.ServiceModel.Channels.BindingContext context)
		{ 
			// Only ISecurityCapabilities requests get the custom object. The cast through object
			// is needed because T is unconstrained.
			if (typeof(T) == typeof(ISecurityCapabilities))
				return (T)(object)new HttpsViaProxySecurityCapabilities();
			return base.GetProperty<T>(context);
		}

		/// <summary>
		/// Method definition for clone method.
		/// </summary>
		public override System.ServiceModel.Channels.BindingElement Clone()
		{ 
			return new HttpsViaProxyTransportBindingElement(this);
		}
		#region Design time API

		/// <summary>
		/// Design time API 
		/// </summary>
		public System.Xml.XmlElement GetTransportTokenAssertion()
		{ 
			return null;
		}

		#endregion
	}

	/// <summary>
	/// Reports encrypt-and-sign protection in both directions and server authentication only. WCF
	/// reads these values when it checks that a binding meets the required protection levels.
	/// </summary>
	class HttpsViaProxySecurityCapabilities : ISecurityCapabilities
	{ 
		public System.Net.Security.ProtectionLevel SupportedRequestProtectionLevel 
		{ 
			get { return System.Net.Security.ProtectionLevel.EncryptAndSign; }
		}
		public System.Net.Security.ProtectionLevel SupportedResponseProtectionLevel 
		{
			get { return System.Net.Security.ProtectionLevel.EncryptAndSign; }
		}
		public bool SupportsClientAuthentication
		{
			get { return false; }
		}
		public bool SupportsClientWindowsIdentity 
		{
			get {return false;}
		}
		public bool SupportsServerAuthentication 
		{ 
			get { return true; }
		}
	}

	/// <summary>
	/// Makes bindings defined in configuration create HttpsViaProxyTransportBindingElement.
	/// BindingElementType and CreateDefaultBindingElement both name that type.
	/// </summary>
	class HttpsViaProxyTransportElement : System.ServiceModel.Configuration.HttpTransportElement
	{ 
		public override Type BindingElementType
		{
			get { return typeof(ZALDETIA.WCF.HttpsViaProxyTransportBindingElement); }
		}
		protected override System.ServiceModel.Channels.TransportBindingElement CreateDefaultBindingElement()
		{ 
			return new ZALDETIA.WCF.HttpsViaProxyTransportBindingElement();
		}
	}
}
