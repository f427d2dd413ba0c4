/*
 * Logs HTTP requests and replies that pass through a WCF service via Common.Logging, and, when the
 * logger is backed by log4net, stores request details in log4net's logical thread context so later
 * log lines can use them. Those details are the HTTP method, the header text, a GUID taken from
 * the URL, a function name and the ASP.NET session id. ApplyDispatchBehavior attaches a new
 * inspector to every endpoint. WCF then passes the URI returned by AfterReceiveRequest back to
 * BeforeSendReply as correlationState. Message bodies are read by buffering the message and giving
 * the caller a rebuilt copy through the ref parameter, because a WCF message can be read only
 * once. The static helpers copy, restore or clear the stored context values.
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
    public class WcfMessageLogger : BehaviorExtensionElement, IDispatchMessageInspector, IServiceBehavior
    {
        #region Members
        /// <summary>
        /// One logger shared by every inspector instance, created once by the static constructor.
        /// </summary>
        private static readonly Common.Logging.ILog m_oLog;
        #endregion
        #region Constructors
        static WcfMessageLogger()
        {
            m_oLog = LoggerHelper.CreateLogger(typeof(WcfMessageLogger));
        }
        #endregion
        #region IDispatchMessageInspector Properties
        /// <summary>
        /// The returned To-header URI comes back unchanged as correlationState in BeforeSendReply
        /// for the same message. Returning null, when there is no To header or an exception was
        /// caught, makes BeforeSendReply skip the reply.
        /// </summary>
        public object AfterReceiveRequest(ref Message request, IClientChannel channel, InstanceContext instanceContext)
        {
            try
            {
                if (request != null && request.Headers != null && request.Headers.To != null)
                {
                    // The session id is stored only when the backing logger is log4net, whose
                    // LogicalThreadContext holds these values.
                    if (HttpContext.Current != null && m_oLog is Log4NetLogger)
                    {
                        LogicalThreadContext.Properties["IISSessionID"] = HttpContext.Current.Session.SessionID;
                    }
                    Uri callbackUri = request.Headers.To;
                    // Only messages that carry the "HttpOperationName" property are logged or get
                    // context values.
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
                        // With log4net, the method and header text go into context properties and
                        // the builder starts over, so the debug entry holds only the body. Other
                        // loggers get headers, a blank line and the body in one entry.
                        if (m_oLog is Log4NetLogger)
                        {
                            LogicalThreadContext.Properties["Method"] = httpReq.Method;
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
                            // MessageToString consumes the request and puts an unread copy back
                            // into request, so the service still receives a readable message.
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
                // correlationState is null when AfterReceiveRequest found no To header or failed,
                // and then the reply is not logged.
                if (correlationState != null)
                {
                    Uri requestUri = (Uri)correlationState;
                    if (m_oLog.IsDebugEnabled && (!requestUri.ToString().EndsWith(".svc")))
                    {
                        if (HttpContext.Current != null)
                        {
                            LogicalThreadContext.Properties["IISSessionID"] = HttpContext.Current.Session.SessionID;
                        }
                        var logEntry = new StringBuilder();

                        logEntry.AppendLine(string.Format("Response to request to {0}:", (Uri)correlationState));
                        var httpResp = (HttpResponseMessageProperty)reply.Properties[HttpResponseMessageProperty.Name];
                        logEntry.AppendLine(string.Format("{0} {1}", (int)httpResp.StatusCode, httpResp.StatusCode));
                        // As with requests, log4net gets the status line through the "Headers"
                        // property, and the entry carries only the body.
                        if (m_oLog is Log4NetLogger)
                        {
                            LogicalThreadContext.Properties["Headers"] = logEntry.ToString();
                            logEntry = new StringBuilder();
                        }


                        if (reply.IsEmpty == false)
                        {
                            // reply is replaced by a buffered copy so WCF can still send it after
                            // the body was read for logging.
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
        /// Returns the segment at location with every slash removed, so "Orders/" becomes "Orders",
        /// and an empty segment gives an empty string.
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
        /// Reverses the URI segments so index 0 is the last path segment. SessionID and
        /// FunctionName are reset first, so values from an earlier request on the same logical
        /// thread do not carry over.
        /// </summary>
        private void SetMethodInformation(HttpRequestMessageProperty httpReq, Uri requestUri)
        {
            LogicalThreadContext.Properties["Method"] = httpReq.Method;
            LogicalThreadContext.Properties["SessionID"] = null;
            LogicalThreadContext.Properties["FunctionName"] = null;
            if (requestUri.Segments != null && requestUri.Segments.Length > 0)
            {
                List<string> items = new List<string>(requestUri.Segments);
                items.Reverse();
                // A last segment without a trailing slash is tried as a GUID. For
                // "/Service.svc/GetOrder/<guid>" this gives SessionID = the GUID and FunctionName
                // = "GetOrder". For "/Service.svc/GetAll" no GUID is set and FunctionName becomes
                // "Service.svc".
                if (!items[0].Contains("/"))
                {
                    try
                    {
                        // The Guid constructor throws on text that is not a GUID, and the empty
                        // catch leaves SessionID null.
                        Guid itemGuid = new Guid(items[0]);
                        LogicalThreadContext.Properties["SessionID"] = itemGuid;
                    }
                    catch
                    { }

                    if (items.Count > 1)
                    {
                        LogicalThreadContext.Properties["FunctionName"] = GetFunctionName(items, 1);
                    }
                    return;
                }

                // A path ending in "/", such as "/Service.svc/GetAll/", uses the last segment, so
                // FunctionName is "GetAll".
                LogicalThreadContext.Properties["FunctionName"] = GetFunctionName(items, 0);
            }
        }

        private WebContentFormat GetMessageContentFormat(Message message)
        {
            WebContentFormat format = WebContentFormat.Default;
            // Without a WebBodyFormatMessageProperty the format stays Default and the body is
            // treated as XML.
            if (message.Properties.ContainsKey(WebBodyFormatMessageProperty.Name))
            {
                format = ((WebBodyFormatMessageProperty)message.Properties[WebBodyFormatMessageProperty.Name]).Format;
            }

            return format;
        }
        /// <summary>
        /// Writes the message with a writer matching its body format and decodes the bytes as UTF-8
        /// for the log. It then reads the same buffer back into a new Message with the same version
        /// and copied properties, and hands that back through ref. Raw bodies go to ReadRawBody.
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

            // WriteMessage consumes the original message, which is why the caller must be given
            // the rebuilt one.
            message.WriteMessage(writer);
            writer.Flush();
            string messageBody = Encoding.UTF8.GetString(ms.ToArray());
            // Rewinds the buffer so the reader starts at the first byte that was written.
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

            // The maximum header size and quotas let large messages be read back without quota
            // errors.
            Message newMessage = Message.CreateMessage(reader, int.MaxValue, message.Version);
            newMessage.Properties.CopyProperties(message.Properties);
            message = newMessage;
            return messageBody;
        }

        /// <summary>
        /// Raw bodies are a "Binary" element holding base64 content. The decoded bytes are logged
        /// as UTF-8 text, then wrapped again in a binary-XML "Binary" element so the rebuilt
        /// message keeps the same shape.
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
        /// Adds a fresh inspector to each endpoint of each channel dispatcher. The cast expects
        /// every dispatcher to be a ChannelDispatcher.
        /// </summary>
        public void ApplyDispatchBehavior(ServiceDescription serviceDescription, ServiceHostBase serviceHostBase)
        {
            foreach (var channel in serviceHostBase.ChannelDispatchers)
            {
                foreach (var ed in ((ChannelDispatcher)channel).Endpoints)
                {
                    ed.DispatchRuntime.MessageInspectors.Add(new WcfMessageLogger());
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
        /// Used when the class is registered as a configuration behavior extension; it returns an
        /// instance that is both the behavior and the inspector source.
        /// </summary>
        protected override object CreateBehavior()
        {
            return new WcfMessageLogger();
        }

        public override Type BehaviorType
        {
            get { return typeof(WcfMessageLogger); }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Copies the five known context values into a string dictionary and skips null ones.
        /// SessionID goes through ToString because it is stored as a Guid. Used together with
        /// SetDataForCurrentThreadContext to move the context to other code paths.
        /// </summary>
        public static Dictionary<string, string> GetDataForCurrentThreadContext()
        {
            var result = new Dictionary<string, string>();

            if (LogicalThreadContext.Properties["Method"] != null)
            {
                result.Add("Method", (string)LogicalThreadContext.Properties["Method"]);
            }

            if (LogicalThreadContext.Properties["Headers"] != null)
            {
                result.Add("Headers", (string)LogicalThreadContext.Properties["Headers"]);
            }

            if (LogicalThreadContext.Properties["SessionID"] != null)
            {
                result.Add("SessionID", LogicalThreadContext.Properties["SessionID"].ToString());
            }

            if (LogicalThreadContext.Properties["FunctionName"] != null)
            {
                result.Add("FunctionName", (string)LogicalThreadContext.Properties["FunctionName"]);
            }

            if (LogicalThreadContext.Properties["IISSessionID"] != null)
            {
                result.Add("IISSessionID", (string)LogicalThreadContext.Properties["IISSessionID"]);
            }

            return result;
        }
        /// <summary>
        /// Writes every pair back into the logical thread context. Values come back as strings, so
        /// a SessionID restored here is a string, not a Guid.
        /// </summary>
        public static void SetDataForCurrentThreadContext(Dictionary<string, string> data)
        {
            foreach (var item in data)
            {
                LogicalThreadContext.Properties[item.Key] = item.Value;
            }
        }
        /// <summary>
        /// Clears current thread context
        /// </summary>
        public static void ClearDataForCurrentThreadContext()
        {
            // Clears the values only when log4net backs the logger, matching the cases in which
            // the inspectors set them.
            if (m_oLog != null && m_oLog is Common.Logging.Log4Net.Log4NetLogger)
            {
                LogicalThreadContext.Properties["Method"] = null;
                LogicalThreadContext.Properties["Headers"] = null;
                LogicalThreadContext.Properties["SessionID"] = null;
                LogicalThreadContext.Properties["FunctionName"] = null;
                LogicalThreadContext.Properties["IISSessionID"] = null;
            }
        }
        #endregion
    }
}
