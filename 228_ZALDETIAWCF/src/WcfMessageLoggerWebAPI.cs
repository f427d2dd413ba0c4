/*
 * Logs HTTP requests and replies through Common.Logging, and also stores the ASP.NET session id
 * and the session's "UserName" value in log4net's logical thread context whenever an HttpContext
 * exists. ApplyDispatchBehavior puts a new inspector on every endpoint. The request URI returned
 * by AfterReceiveRequest comes back as correlationState in BeforeSendReply, which logs the status
 * line and body of replies for that request. Bodies are read by buffering the message and handing
 * the caller a rebuilt copy through the ref parameter, since a WCF message can be read only once.
 * The request's function name is taken from the last URL segment and stored in the context.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Runtime.Serialization.Json;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Configuration;
using System.ServiceModel.Description;
using System.ServiceModel.Dispatcher;
using System.Text;
using System.Web;
using System.Xml;
using Common.Logging;
using Common.Logging.Log4Net;
using log4net;

namespace ZALDETIA.WCF
{
    public class WcfMessageLoggerWebAPI : BehaviorExtensionElement, IDispatchMessageInspector, IServiceBehavior
    {
        #region Members
        /// <summary>
        /// One logger shared by all inspector instances, set once in the static constructor.
        /// </summary>
        private static readonly Common.Logging.ILog m_oLog;
        #endregion
        #region Constructors
        static WcfMessageLoggerWebAPI()
        {
            m_oLog = LoggerHelper.CreateLogger(typeof(WcfMessageLoggerWebAPI));
        }
        #endregion
        #region IDispatchMessageInspector Properties
        /// <summary>
        /// Returns the To-header URI, which WCF gives back as correlationState to BeforeSendReply.
        /// It returns null when there is no To header or an exception was caught, and then the
        /// reply is not logged.
        /// </summary>
        public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext)
        {
            try
            {
                if (request != null && request.Headers != null && request.Headers.To != null)
                {
                    // The session id and UserName are stored regardless of the logger type,
                    // whenever an ASP.NET context is present.
                    if (HttpContext.Current != null)
                    {
                        LogicalThreadContext.Properties["IISSessionID"] = HttpContext.Current.Session.SessionID;
                        if (HttpContext.Current.Session["UserName"] != null)
                        {
                            LogicalThreadContext.Properties["UserName"] = HttpContext.Current.Session["UserName"];
                        }
                    }
                    Uri callbackUri = request.Headers.To;
                    // Only messages that carry the "HttpOperationName" property are logged or get
                    // a function name.
                    if (m_oLog != null && m_oLog.IsDebugEnabled && request.Properties.ContainsKey("HttpOperationName"))
                    {
                        var logEntry = new StringBuilder();
                        HttpRequestMessageProperty httpReq = (HttpRequestMessageProperty)request.Properties[HttpRequestMessageProperty.Name];
                        logEntry.AppendLine(string.Format("{0} {1}", httpReq.Method, callbackUri));
                        if (httpReq != null && httpReq.Headers != null)
                        {
                            foreach (string key in httpReq.Headers.AllKeys)
                            {
                                logEntry.AppendLine(string.Format("{0}: {1}", key, httpReq.Headers[key]));
                            }
                        }
                        // With log4net, the header text is moved into the "Headers" property and
                        // the builder restarts, so the debug entry carries only the body. Other
                        // loggers get headers, a blank line and the body together.
                        if (m_oLog is Log4NetLogger)
                        {
                            LogicalThreadContext.Properties["Headers"] = logEntry.ToString();
                            logEntry = new StringBuilder();

                            SetMethodInformation(httpReq, callbackUri);
                        }
                        else
                        {
                            logEntry.AppendLine("");
                        }

                        if (request.IsEmpty == false)
                        {
                            // MessageToString puts an unread copy back into request so the service
                            // can still read it.
                            logEntry.AppendLine(MessageToString(ref request));
                            m_oLog.Debug(logEntry);
                        }
                        else
                        {
                            m_oLog.Debug(logEntry.ToString());
                        }
                    }
                    else if (m_oLog.IsInfoEnabled && request != null && request.Properties.ContainsKey("HttpOperationName"))
                    {
                        HttpRequestMessageProperty httpReq = (HttpRequestMessageProperty)request.Properties[HttpRequestMessageProperty.Name];

                        if (m_oLog is Log4NetLogger)
                        {
                            SetMethodInformation(httpReq, callbackUri);
                        }
                    }

                    return callbackUri;
                }

                return null;
            }
            catch (Exception ex)
            {
                if (m_oLog != null)
                {
                    m_oLog.Error(ex);
                }

                return null;
            }
        }
        public void BeforeSendReply(ref Message reply, object correlationState)
        {
            try
            {
                if (correlationState != null)
                {
                    // The session values are refreshed for the reply thread before any logging
                    // happens.
                    if (HttpContext.Current != null)
                    {
                        LogicalThreadContext.Properties["IISSessionID"] = HttpContext.Current.Session.SessionID;
                        if (HttpContext.Current.Session["UserName"] != null)
                        {
                            LogicalThreadContext.Properties["UserName"] = HttpContext.Current.Session["UserName"];
                        }
                    }
                    Uri requestUri = (Uri)correlationState;
                    // Replies to URIs ending in ".svc" are not logged, while URIs with a path
                    // after ".svc" are.
                    if (m_oLog.IsDebugEnabled && (!requestUri.ToString().EndsWith(".svc")))
                    {
                        var logEntry = new StringBuilder();

                        logEntry.AppendLine(string.Format("Response to request to {0}:", (Uri)correlationState));

                        // The status line is added only when the reply carries an HTTP response
                        // property, for example "200 OK".
                        if (reply.Properties.ContainsKey(HttpResponseMessageProperty.Name))
                        {
                            var httpResp = (HttpResponseMessageProperty)reply.Properties[HttpResponseMessageProperty.Name];
                            logEntry.AppendLine(string.Format("{0} {1}", (int)httpResp.StatusCode, httpResp.StatusCode));
                        }

                        if (m_oLog is Log4NetLogger)
                        {
                            LogicalThreadContext.Properties["Headers"] = logEntry.ToString();
                            logEntry = new StringBuilder();
                        }


                        if (reply.IsEmpty == false)
                        {
                            // reply is replaced by a buffered copy so it can still be sent.
                            logEntry.AppendLine(MessageToString(ref reply));
                        }
                        else
                        {
                            m_oLog.Debug(string.Empty);
                        }

                        m_oLog.Debug(logEntry.ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                if (m_oLog != null)
                {
                    m_oLog.Error(ex);
                }
            }
        }
        #endregion
        #region Private Methods
        /// <summary>
        /// Returns the segment at location with slashes removed, for example "Save/" becomes
        /// "Save", or an empty string for an empty segment.
        /// </summary>
        private string GetFunctionName(List<string> values, int location)
        {
            string functionName = values[location];
            if (functionName.Length > 0)
            {
                functionName = functionName.Replace("/", "");
                return functionName;
            }
            return string.Empty;
        }

        /// <summary>
        /// FunctionName becomes the last path segment without slashes. Both "/Api.svc/Save" and
        /// "/Api.svc/Save/" give "Save". It is reset first so an earlier request's value does not
        /// remain.
        /// </summary>
        private void SetMethodInformation(HttpRequestMessageProperty httpReq, Uri requestUri)
        {
            LogicalThreadContext.Properties["FunctionName"] = null;
            if (requestUri.Segments != null && requestUri.Segments.Length > 0)
            {
                List<string> items = new List<string>(requestUri.Segments);
                items.Reverse();
                LogicalThreadContext.Properties["FunctionName"] = GetFunctionName(items, 0);
            }
        }

        private WebContentFormat GetMessageContentFormat(Message message)
        {
            WebContentFormat format = WebContentFormat.Default;
            // Without a body-format property the body is treated as XML (Default).
            if (message.Properties.ContainsKey(WebBodyFormatMessageProperty.Name))
            {
                format = ((WebBodyFormatMessageProperty)message.Properties[WebBodyFormatMessageProperty.Name]).Format;
            }

            return format;
        }
        /// <summary>
        /// Serializes the message with a text or JSON writer matching its format and captures the
        /// bytes as UTF-8. It then reads the buffer back into a new Message with the same version
        /// and properties, returned through ref. Raw bodies are handled by ReadRawBody.
        /// </summary>
        private string MessageToString(ref Message message)
        {
            WebContentFormat messageFormat = GetMessageContentFormat(message);

            MemoryStream ms = new MemoryStream();
            XmlDictionaryWriter writer = null;
            switch (messageFormat)
            {
                case WebContentFormat.Default:
                case WebContentFormat.Xml:
                    writer = XmlDictionaryWriter.CreateTextWriter(ms);
                    break;
                case WebContentFormat.Json:
                    writer = JsonReaderWriterFactory.CreateJsonWriter(ms);
                    break;
                case WebContentFormat.Raw:
                    return ReadRawBody(ref message);
                default:
                    break;
            }

            // Writing consumes the original message, so only the rebuilt copy is readable
            // afterwards.
            message.WriteMessage(writer);
            writer.Flush();
            string messageBody = Encoding.UTF8.GetString(ms.ToArray());
            // Rewinds so the new reader starts at the beginning of the written bytes.
            ms.Position = 0;

            XmlDictionaryReader reader;
            if (messageFormat == WebContentFormat.Json)
            {
                reader = JsonReaderWriterFactory.CreateJsonReader(ms, XmlDictionaryReaderQuotas.Max);
            }
            else
            {
                reader = XmlDictionaryReader.CreateTextReader(ms, XmlDictionaryReaderQuotas.Max);
            }

            // The maximum header size and quotas allow large bodies to be read back.
            Message newMessage = Message.CreateMessage(reader, int.MaxValue, message.Version);
            newMessage.Properties.CopyProperties(message.Properties);
            message = newMessage;
            return messageBody;
        }

        /// <summary>
        /// Reads the base64 content of the "Binary" body element and logs it as UTF-8 text. The
        /// same bytes are then rewrapped in a binary-XML "Binary" element so the rebuilt message
        /// has the same body shape.
        /// </summary>
        private string ReadRawBody(ref Message message)
        {
            XmlDictionaryReader bodyReader = message.GetReaderAtBodyContents();
            bodyReader.ReadStartElement("Binary");
            byte[] bodyBytes = bodyReader.ReadContentAsBase64();
            string messageBody = Encoding.UTF8.GetString(bodyBytes);

            var bodyStream = new MemoryStream();
            var bodyWriter = XmlDictionaryWriter.CreateBinaryWriter(bodyStream);
            bodyWriter.WriteStartElement("Binary");
            bodyWriter.WriteBase64(bodyBytes, 0, bodyBytes.Length);
            bodyWriter.WriteEndElement();
            bodyWriter.Flush();
            bodyStream.Position = 0;
            var newMessage = Message.CreateMessage(XmlDictionaryReader.CreateBinaryReader(bodyStream, XmlDictionaryReaderQuotas.Max), int.MaxValue, message.Version);
            newMessage.Properties.CopyProperties(message.Properties);
            message = newMessage;
            return messageBody;
        }
        #endregion

        #region IServiceBehavior Properties
        /// <summary>
        /// Adds a new inspector to each endpoint of each channel dispatcher; each dispatcher is
        /// cast to ChannelDispatcher.
        /// </summary>
        public void ApplyDispatchBehavior(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
            foreach (var channel in serviceHostBase.ChannelDispatchers)
            {
                foreach (var ed in ((ChannelDispatcher)channel).Endpoints)
                {
                    ed.DispatchRuntime.MessageInspectors.Add(new WcfMessageLoggerWebAPI());
                }
            }
        }

        public void AddBindingParameters(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase, Collection<ServiceEndpoint> endpoints, BindingParameterCollection bindingParameters)
        {
        }

        public void Validate(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
        }

        /// <summary>
        /// Called when the class is used as a configuration behavior extension.
        /// </summary>
        protected override object CreateBehavior()
        {
            return new WcfMessageLoggerWebAPI();
        }

        public override Type BehaviorType
        {
            get { return typeof(WcfMessageLoggerWebAPI); }
        }
        #endregion
    }
}
