/*
 * Declares the remoting contract for a vendor host: a numbered set of quote actions, a relay for
 * quote-closed notifications, and error messages that travel as XML text. A client builds an
 * EventShimQuoteClosed around an IVendorRemoteInterface proxy and subscribes to the shim's own
 * event. When the host raises QuoteClosed, it calls back into the shim, which forwards the quote
 * XML to local handlers. Error lists are serialized by wrapping each message's own XML fragment,
 * and loading them reverses that element by element.
 */
using System;

using System.Collections.Generic;

using System.Text;
using System.Xml;
using System.Runtime.Remoting;

namespace WeltaRia
{

    /// <summary>
    /// Values count up from zero, so SaveQuote is 12 and MarkClean is 25; the explicit 26 on
    /// ImportIntoQuote equals the next implicit value, which keeps the numbering continuous and
    /// without duplicates.
    /// </summary>
    public enum QuoteActions
    {
        CertifyQuote,
        OrderQuote,
        ContractQuote,
        BookQuote,
        EngineerQuote,
        LeadTimeQuote,
        CopyQuote,
        LoadQuote,
        DownloadQuote,
        UpdatePOData,
        CopyLineAcrossQuotes,
        TemplateChanges,
        SaveQuote,
        // Named by 009 (VendorRemoteHost).
        Delete, UpdateAvailability, UpdateAutomap, UpdateTimeStamp, ReservationStatus, ApproveReservation, EditQuoteNoLoad, SaveQuoteAsTemplate, ProcessMessagesForQuote, LogOff, Refresh, MarkDirty, MarkClean,
        // Named by 009 (Form1).
        ImportIntoQuote = 26, LastTouchQuote, LineAddedToQuote, POChange, ReloadQuote
    }

    public delegate void OnQuoteClosed(string QuoteXML);

    /// <summary>
    /// Because it derives from MarshalByRefObject, the host holds a reference to this object rather
    /// than a copy, so the host's event invocation runs ServerQuoteClosed here in the client
    /// process.
    /// </summary>
    public sealed class EventShimQuoteClosed : MarshalByRefObject
    {
        /// <summary>
        /// Subscribing in the constructor means the shim relays events from the moment it exists;
        /// there is no matching unsubscribe.
        /// </summary>
        public EventShimQuoteClosed(IVendorRemoteInterface Proxy)
        {
            //z Register a function with its event handler
            Proxy.QuoteClosed += new OnQuoteClosed(this.ServerQuoteClosed);
        }

        // Publish an event that remote clients can subscribe to
        public event OnQuoteClosed QuoteClosed;

        /// <summary>
        /// OneWay lets the host fire the event without waiting for a reply, and an exception thrown
        /// by a client handler does not flow back to the host.
        /// </summary>
        [System.Runtime.Remoting.Messaging.OneWay]
        public void ServerQuoteClosed(string QuoteXML)
        {
            // Broadcast this to all subscribers
            if (QuoteClosed != null)
                QuoteClosed(QuoteXML);
        }
        //z Override lifetime to keep it alive after subscribers are
        //z finished with it (not desirable if we can properly dispose)
        public override object InitializeLifetimeService()
        {
            // A null lease tells remoting never to expire this object.
            return null;
        }


    }

    public class RemoteErrorMessage
    {
        #region properties
        private string m_sMessage;
        public string Message
        {
            set { m_sMessage = value; }
            get { return m_sMessage; }
        }
        #endregion

        #region xml serialization and deserialization
        /// <summary>
        /// For example, the message "x" produces
        /// &lt;RemoteErrorMessage&gt;&lt;Message&gt;x&lt;/Message&gt;&lt;/RemoteErrorMessage&gt;;
        /// leaving out the XML declaration lets the list splice this fragment into its own output.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            xmlSettings.ConformanceLevel = ConformanceLevel.Auto;
            XmlWriter xw = XmlWriter.Create(sb, xmlSettings);
            xw.WriteStartElement("RemoteErrorMessage");

            xw.WriteStartElement("Message");
            xw.WriteString(Message);
            xw.WriteEndElement();
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);

            LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// The node must have a Message child; if it does not, n is null and reading InnerText
        /// throws.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode n;

            n = node.SelectSingleNode("Message");
            Message = n.InnerText;

        }
        #endregion
    }

    public class RemoteErrorMessageList : List<RemoteErrorMessage>
    {
        public RemoteErrorMessage AddErrorMessage(string Message)
        {
            RemoteErrorMessage oREMessage = new RemoteErrorMessage();
            oREMessage.Message = Message;
            this.Add(oREMessage);
            return oREMessage;
        }

        #region xml serialization and deserialization
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlSettings = new XmlWriterSettings();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            xmlSettings.ConformanceLevel = ConformanceLevel.Auto;
            XmlWriter xw = XmlWriter.Create(sb, xmlSettings);

            xw.WriteStartElement("RemoteErrorMessageList");

            // WriteRaw inserts each fragment unescaped, so the children are real elements. An
            // empty list yields one empty RemoteErrorMessageList element.
            foreach (RemoteErrorMessage rem in this)
                xw.WriteRaw(rem.GetSerialization());

            xw.WriteEndElement();
            xw.Flush();
            xw.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Parsed messages are appended to any already in the list, and each child element of the
        /// root is read as one RemoteErrorMessage.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(sXML);

            foreach (XmlNode n in doc.DocumentElement.ChildNodes)
            {
                RemoteErrorMessage oREM = new RemoteErrorMessage();
                oREM.LoadSerialization(n);
                this.Add(oREM);
            }
        }
        #endregion
    }

    ////////////////////////
    /// INTERFACE DEFINITION
    ////////////////////////
    public interface IVendorRemoteInterface
    {
        // Published event
        event OnQuoteClosed QuoteClosed;
        // methods
        bool IsAlive();
        string GetVersion();
        // Determine if any interface calls from another assembly generated an exception
        bool HasException { get; }
        string RemoteErrorMessages { get; }
        /// <summary>
        /// Success is reported through the bool return, and any result text comes back through the
        /// out parameter.
        /// </summary>
        bool RunFunction(string InputData, out string OutPutData);

        bool ShutDown();
    }
}
