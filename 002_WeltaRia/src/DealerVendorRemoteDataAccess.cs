/*
 * Drives quote operations in a separate vendor system reached through .NET Remoting on the local
 * machine, at a TCP port read from a file under the install folder. Most operations send
 * serialized QuoteInputData through RunFunction, then hand ZALDETIAVendorTBox.Show a thread that
 * polls every 500 ms until m_bWaitingForQuote is cleared or the server stops answering.
 * ProcessOutputData clears that flag and fills m_oOutputData when the vendor raises QuoteClosed,
 * so callers read the reply from that shared field once Show returns. CheckErrorMessages then
 * rethrows any socket exception a worker thread captured and loads the server's error list.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Windows.Forms;
using System.Threading;
using System.Resources;
using System.Runtime.Remoting;
using System.Net;
using ZALDETIA.Versioning;

namespace WeltaRia
{
    /// <summary>
    /// Wraps one remoting proxy and the state shared between the calling thread, the polling
    /// threads and the QuoteClosed callback. Every operation uses the same m_oOutputData and
    /// m_bWaitingForQuote pair, so each one resets them before it waits. The constructor must find
    /// the server alive, or the server version stays null and every operation that checks
    /// VersionIsSupported fails at once.
    /// </summary>
    public class DealerVendorRemoteDataAccess
    {
        /// <summary>
        /// Minimum vendor version. Its parsed form is compared against the server version in
        /// VersionIsSupported, and CreateNewQuote quotes this string in its version failure
        /// message.
        /// </summary>
        private const string m_sMinVersion = "2.0.3015.0";
        private readonly System.Version m_oMinVersion;

        /// <summary>
        /// Remoting proxy built in the constructor; operations test it for null before each remote
        /// call.
        /// </summary>
        private IVendorRemoteInterface m_oDataAccess;

        /// <summary>
        /// Path of the file holding the port number, relative to the install folder passed to
        /// GetRemoteControlConnectionPort.
        /// </summary>
        private string m_sPortFileLocation;

        /// <summary>
        /// Latest reply delivered through QuoteClosed. Each operation sets it to null before
        /// waiting, and ProcessOutputData sets it to null before parsing, so a null value after the
        /// wait means no usable reply arrived.
        /// </summary>
        private QuoteOutputData m_oOutputData;
        /// <summary>
        /// True while an operation waits for the vendor. The polling loops in WaitingThread,
        /// SaveQuoteThread and UpdateQuoteThread run until ProcessOutputData sets it false.
        /// </summary>
        private bool m_bWaitingForQuote;
        /// <summary>
        /// Raw version string kept for the CreateNewQuote failure message; it stays null when the
        /// server was not alive at construction.
        /// </summary>
        private string m_sServerVersion;
        /// <summary>
        /// Null when the server was not alive at construction or its version string could not be
        /// parsed, which makes VersionIsSupported return false.
        /// </summary>
        private System.Version m_oServerVersion;

        /// <summary>
        /// Lock object guarding the dirty and background lists, and the update of m_oOutputData in
        /// ProcessOutputData.
        /// </summary>
        private readonly string DataLock = "locker";
        /// <summary>
        /// Passed to every ZALDETIAVendorTBox.Show call; SaveQuote also reads its Name for the
        /// progress message.
        /// </summary>
        private DealerVendorProcess m_oDealerVendor;

        /// <summary>
        /// Errors of the last operation. Each operation clears it on entry, and CheckErrorMessages
        /// may replace it with the list reported by the server.
        /// </summary>
        private RemoteErrorMessageList m_oErrorMessages;


        /// <summary>
        /// IDs of quotes the vendor reported as changed and not yet saved. SaveQuote only goes
        /// ahead for an ID found here.
        /// </summary>
        private List<Guid> m_lDirtyQuotes;
        /// <summary>
        /// IDs moved here from the dirty list while a save runs. An ID leaves when a reply marks
        /// background processing complete or when the save fails.
        /// </summary>
        private List<Guid> m_lBackgroundQuotes;

        /// <summary>
        /// Error used when the wait ends without any reply data.
        /// </summary>
        private const string m_sServerCommunicationLost = "Communication with the vendor has been lost. No changes have been made";

        /// <summary>
        /// Subscription to the vendor's QuoteClosed event. It is created only when the server was
        /// alive at construction and is detached in ShutDown.
        /// </summary>
        private EventShimQuoteClosed m_QuoteClosedEvent;

        /// <summary>
        /// Lists are created first, so later calls that lock and read them never see null. The
        /// remaining steps then run in order: store the port file path, build the proxy, and ask
        /// the live server for its version.
        /// </summary>
        public DealerVendorRemoteDataAccess(string InstallLocation, string PortFileLocation, DealerVendorProcess dealerVendor)
        {
            m_lDirtyQuotes = new List<Guid>();
            m_lBackgroundQuotes = new List<Guid>();

            // Unlike the server version below, this parse is not wrapped in a try block.
            m_oMinVersion = ApplicationVersioning.LoadVersion(m_sMinVersion);

            // Stored before the next line because GetRemoteControlConnectionPort reads this field.
            m_sPortFileLocation = PortFileLocation;
            // Points at the loopback address. The port is 0 when the port file is missing or does
            // not hold an integer.
            m_oDataAccess = CreateRemoteComponent("127.0.0.1", GetRemoteControlConnectionPort(InstallLocation));
            m_oDealerVendor = dealerVendor;
            m_oErrorMessages = new RemoteErrorMessageList();

            m_QuoteClosedEvent = null;
            // First real remote call. If it reports false, the server version and event shim stay
            // null, so versioned operations fail and no QuoteClosed reply can reach this object.
            if (IsAlive)
            {
                m_sServerVersion = m_oDataAccess.GetVersion();
                // An unparsable version string leaves the parsed version null instead of making
                // construction fail.
                try
                {
                    m_oServerVersion = ApplicationVersioning.LoadVersion(m_sServerVersion);
                }
                catch
                {
                    m_oServerVersion = null;
                }

                // The shim routes the vendor's QuoteClosed event to es_QuoteClosed, which is the
                // only path by which waits end with data.
                m_QuoteClosedEvent = new EventShimQuoteClosed(m_oDataAccess);
                m_QuoteClosedEvent.QuoteClosed += es_QuoteClosed;
            }
        }

        /// <summary>
        /// Every operation calls Clear on this list, so a value assigned through the setter is what
        /// those calls act on.
        /// </summary>
        public RemoteErrorMessageList ErrorMessages
        {
            get
            {
                return m_oErrorMessages;
            }
            set
            {
                m_oErrorMessages = value;
            }
        }

        /// <summary>
        /// Detaches the QuoteClosed handler before asking the server to shut down, so a callback
        /// raised during shutdown no longer reaches ProcessOutputData. Returns the server's
        /// ShutDown result, or false when there is no proxy. The proxy field itself is kept.
        /// </summary>
        public bool ShutDown()
        {
            if (m_oDataAccess != null)
            {
                if (m_QuoteClosedEvent != null)
                {
                    m_QuoteClosedEvent.QuoteClosed -= es_QuoteClosed;
                    m_QuoteClosedEvent = null;
                }

                return m_oDataAccess.ShutDown();
            }
            
            return false;
        }

        
        /// <summary>
        /// Any exception from the remote call, such as when the vendor process is gone, reads as
        /// false. The polling loops rely on this to stop waiting instead of throwing.
        /// </summary>
        public bool IsAlive
        {
            get
            {
                try
                {
                    if (m_oDataAccess != null)
                    {
                        return m_oDataAccess.IsAlive();
                    }
                    else
                    { return false; }
                }
                catch
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// True while at least one saved quote awaits background completion. It reads under the
        /// lock because the callback path edits the same list.
        /// </summary>
        public bool HasBackgroundProcesses
        {
            get
            {
                lock (DataLock)
                {
                    return m_lBackgroundQuotes != null && m_lBackgroundQuotes.Count > 0;
                }
            }
        }

        /// <summary>
        /// Books a quote in the vendor system. It sends the request, waits for QuoteClosed, and
        /// counts the call as a success only when the returned quote parses with status Booked. The
        /// output object is always created, even on failure.
        /// </summary>
        public bool BookQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                // Set before RunFunction, so a clear made by ProcessOutputData in answer to this
                // request is not undone afterwards.
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                // When RunFunction returns false, no waiting happens and bRetVal stays true, so
                // the result rests on CheckErrorMessages alone.
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    // Cleared so that a reply left over from an earlier operation cannot be taken
                    // for this one.
                    m_oOutputData = null;
                    // Show gets a thread built on WaitingThread together with the progress text
                    // and title from the resources. After it returns, the reply is read from
                    // m_oOutputData.
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                    DealerVendorResource.Strings.BookingQuoteSeeVendorSystem,
                    DealerVendorResource.Strings.BookQuote, m_oDealerVendor);

                    // Null here means no callback arrived, the callback carried empty XML, or the
                    // wait ended because IsAlive turned false.
                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML != null && output.SerializedQuoteXML.Length > 0)
                        {
                            clsQuotation oQuotation = new clsQuotation();
                            oQuotation.LoadSerialization(output.SerializedQuoteXML);
                            // The vendor may close the quote without booking it. Only a returned
                            // status of Booked counts as success.
                            if (oQuotation.Status != QuoteStatus.Booked)
                            {
                                ErrorMessages.AddErrorMessage("" + "Booking failed");
                                bRetVal = false;
                            }
                        }
                        else
                        {
                            ErrorMessages.AddErrorMessage("" + "Booking failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                // The single & evaluates CheckErrorMessages even when bRetVal is already false, so
                // a captured socket exception is still rethrown and server errors still load. For
                // example, with bRetVal false and no server exception, true & false gives false.
                return CheckErrorMessages() & bRetVal;
            }

            // Reached when there is no proxy or the server version is missing or below the
            // minimum.
            ErrorMessages.AddErrorMessage("" + "Booking failed");
            return false;
        }


        /// <summary>
        /// Same flow as BookQuote, but any non-empty quote XML counts as success and no status is
        /// checked.
        /// </summary>
        public bool DownloadQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.DownloadingQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.DownloadQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        // The XML is not parsed here, so its content is not checked.
                        if (output.SerializedQuoteXML == null || output.SerializedQuoteXML.Length <= 0)
                        {
                            ErrorMessages.AddErrorMessage("" + "Download quote failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Download quote failed");
            return false;
        }


        /// <summary>
        /// Same flow as BookQuote, with success requiring the returned status Contracted.
        /// </summary>
        public bool ContractQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.ContractingQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.ContractQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        // The raw XML is handed back even when the status check below fails, so
                        // callers get the vendor's copy of the quote either way.
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML != null && output.SerializedQuoteXML.Length > 0)
                        {
                            clsQuotation oQuotation = new clsQuotation();
                            oQuotation.LoadSerialization(output.SerializedQuoteXML);
                            // Contracting succeeds only when the returned quote has status Contracted.
                            if (oQuotation.Status != QuoteStatus.Contracted)
                            {
                                ErrorMessages.AddErrorMessage("" + "Contract failed");
                                bRetVal = false;
                            }
                        }
                        else
                        {
                            ErrorMessages.AddErrorMessage("" + "Contract failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Contract failed");
            return false;
        }

        /// <summary>
        /// Same flow as DownloadQuote: a non-empty reply is enough for success.
        /// </summary>
        public bool CopyQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.CopyingQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.CopyQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML == null || output.SerializedQuoteXML.Length <= 0)
                        {
                            ErrorMessages.AddErrorMessage("" + "Copy quote failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Copy quote failed");
            return false;
        }


        /// <summary>
        /// Returns the quote XML the vendor sends back after the lead-time request. As in
        /// DownloadQuote, only its presence is checked.
        /// </summary>
        public bool LeadTimeQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.GettingLeadTimeSeeVendorSystem,
                        DealerVendorResource.Strings.LeadTime, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML == null || output.SerializedQuoteXML.Length <= 0)
                        {
                            ErrorMessages.AddErrorMessage("" + "Lead-Time failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Lead-Time failed");
            return false;
        }



        /// <summary>
        /// Same flow as BookQuote, with success requiring the returned status Certified.
        /// </summary>
        public bool CertifyQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.CertifingQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.CertifyQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML != null && output.SerializedQuoteXML.Length > 0)
                        {
                            clsQuotation oQuotation = new clsQuotation();
                            oQuotation.LoadSerialization(output.SerializedQuoteXML);
                            // Certification succeeds only when the returned quote has status Certified.
                            if (oQuotation.Status != QuoteStatus.Certified)
                            {
                                ErrorMessages.AddErrorMessage("" + "Certification failed");
                                bRetVal = false;
                            }
                        }
                        else
                        {
                            ErrorMessages.AddErrorMessage("" + "Certification failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Certification failed");
            return false;
        }

        /// <summary>
        /// Same flow as BookQuote, with success requiring the returned status Ordered.
        /// </summary>
        public bool OrderQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.OrderingQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.OrderQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML != null && output.SerializedQuoteXML.Length > 0)
                        {
                            clsQuotation oQuotation = new clsQuotation();
                            oQuotation.LoadSerialization(output.SerializedQuoteXML);
                            // Ordering succeeds only when the returned quote has status Ordered.
                            if (oQuotation.Status != QuoteStatus.Ordered)
                            {
                                ErrorMessages.AddErrorMessage("" + "Order failed");
                                bRetVal = false;
                            }
                        }
                        else
                        {
                            ErrorMessages.AddErrorMessage("" + "Order failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Order failed");
            return false;
        }

        /// <summary>
        /// Same flow as BookQuote, with success requiring the returned status Engineering.
        /// </summary>
        public bool EngineerQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;

                bool bRetVal = true;
                string sTempOut = string.Empty;
                if (m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut))
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.EngineeringQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.EngineerQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;

                        if (output.SerializedQuoteXML != null && output.SerializedQuoteXML.Length > 0)
                        {
                            clsQuotation oQuotation = new clsQuotation();
                            oQuotation.LoadSerialization(output.SerializedQuoteXML);
                            // Engineering succeeds only when the returned quote has status Engineering.
                            if (oQuotation.Status != QuoteStatus.Engineering)
                            {
                                ErrorMessages.AddErrorMessage("" + "Engineer Quote Failed");
                                bRetVal = false;
                            }
                        }
                        else
                        {
                            ErrorMessages.AddErrorMessage("" + "Engineer Quote Failed");
                            bRetVal = false;
                        }
                    }
                    else
                    {
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                    }
                }
                return CheckErrorMessages() & bRetVal;
            }

            ErrorMessages.AddErrorMessage("" + "Engineer Quote Failed");
            return false;
        }

        private void es_ActionFinished(string returnXML)
        {
            m_bWaitingForQuote = false;
        }

        /// <summary>
        /// Unlike the status-checking operations, this also requires input.QuoteInputData to be
        /// non-null. It does not inspect the returned XML: once a reply arrives, the result is
        /// decided by CheckErrorMessages.
        /// </summary>
        public bool EditQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            bool bAllOk = true;
            if (input.QuoteInputData != null && m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;
                bool bRetVal = false;
                string sTempOut = string.Empty;
                bRetVal = m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut);
                if (bRetVal)
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.EditingQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.EditQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;
                    }
                    else
                    {
                        output.SerializedQuoteXML = null;
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                        // Setting bAllOk false keeps the communication-lost failure from being
                        // overwritten by the CheckErrorMessages result below.
                        bAllOk = false;
                    }
                }
                // When a reply arrived or RunFunction returned false, bRetVal is replaced by the
                // CheckErrorMessages result.
                if (bAllOk)
                {
                    bRetVal = CheckErrorMessages();
                }
                return bRetVal;
            }
            ErrorMessages.AddErrorMessage("" + "Edit Failed");
            return false;
        }
        /// <summary>
        /// Same flow as EditQuote, without the null check on input.QuoteInputData.
        /// </summary>
        public bool CopyLineItemsAcrossQuotes(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            bool bAllOk = true;
            if (m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;
                bool bRetVal = false;
                string sTempOut = string.Empty;
                bRetVal = m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut);
                if (bRetVal)
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.CopyingLineSeeVendorSystem,
                        DealerVendorResource.Strings.CopyLine, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;
                    }
                    else
                    {
                        output.SerializedQuoteXML = null;
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                        bAllOk = false;
                    }
                }
                if (bAllOk)
                {
                    bRetVal = CheckErrorMessages();
                }
                return bRetVal;
            }
            ErrorMessages.AddErrorMessage("" + "Copy Failed");
            return false;
        }

        /// <summary>
        /// Unlike the other operations, this one does not send the caller's request on this thread.
        /// It copies the quote ID and dealer timestamp into fields, and UpdateQuoteThread builds
        /// its own ProcessMessagesForQuote request, sends it and waits.
        /// </summary>
        public bool UpdateQuote( DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            string sTempOut = string.Empty;
           output = new DealerVendorRemoteDataAccessOutputParameter();
           ErrorMessages.Clear();
           bool bAllOk = true;
           if (m_oDataAccess != null && VersionIsSupported())
           {
               // Kept in fields because the thread entry method takes no parameters.
               gc_gQuoteID = input.QuoteInputData.QuoteID;
               gc_dtLastUpdated = input.QuoteInputData.DealerCopyLastUpdated;
               // Reset so that a return code from an earlier update is not read as this one's.
               g_bUpdateQuoteReturnCode = false;
               m_oOutputData = null;
               m_bWaitingForQuote = true;

               // Adds the user quote number to the progress text when there is one.
               // input.VendorQuote and its Quote must be non-null here.
               if (input.VendorQuote.Quote.UserQuoteNumber != null && input.VendorQuote.Quote.UserQuoteNumber.Length > 0)
               {
                   ZALDETIAVendorTBox.Show(new System.Threading.Thread(UpdateQuoteThread),
                       DealerVendorResource.Strings.UpdatingVendorQuote +
                       input.VendorQuote.Quote.UserQuoteNumber,
                       DealerVendorResource.Strings.UpdateQuote, m_oDealerVendor);
               }
               else
               {
                   ZALDETIAVendorTBox.Show(new System.Threading.Thread(UpdateQuoteThread),
                       DealerVendorResource.Strings.UpdatingVendorQuote,
                       DealerVendorResource.Strings.UpdateQuote, m_oDealerVendor);
               }
               // The XML is copied only when the thread's RunFunction succeeded and a reply
               // arrived. Otherwise output.SerializedQuoteXML stays as constructed.
               if (g_bUpdateQuoteReturnCode && m_oOutputData != null)
               {
                   output.SerializedQuoteXML = m_oOutputData.QuoteXML;
               }
               // CheckErrorMessages also rethrows a socket exception captured by
               // UpdateQuoteThread.
               return CheckErrorMessages() & bAllOk;
           }
           ErrorMessages.AddErrorMessage("" + "Update Quote Failed");
           return false;
       }

       /// <summary>
       /// Hand-off fields written by UpdateQuote before Show and read by UpdateQuoteThread.
       /// </summary>
       private Guid gc_gQuoteID;
       private bool g_bUpdateQuoteReturnCode;
       private DateTime gc_dtLastUpdated;



        /// <summary>
        /// Saves only quotes the vendor has reported as dirty. The ID moves from the dirty list to
        /// the background list, SaveQuoteThread sends the request and waits, and a failed save puts
        /// the ID back on the dirty list.
        /// </summary>
        public bool SaveQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();

            // MinValue stays in place whenever the save does not complete with a reply.
            output.LastServerUpdate = DateTime.MinValue;

            if (input.VendorQuote == null)
            {
                ErrorMessages.AddErrorMessage("The quote to save had no data.");
                return false;
            }

            // PrepareDataForSave returns false, adding no error message, when the ID is not in
            // m_lDirtyQuotes.
            if (!PrepareDataForSave(input.VendorQuote.QuoteID))
                return false;

            if (m_oDataAccess == null)
            {
                ErrorMessages.AddErrorMessage("The vendor system could not be accessed.");
                return false;
            }

            if (!VersionIsSupported())
            {
                ErrorMessages.AddErrorMessage("Saving quotes is not supported in the current environment.");
                return false;
            }

            bool bReturn = false;

            // Hand-off to SaveQuoteThread, which cannot take parameters.
            t_QuoteInputData = input.QuoteInputData;
            t_bReturnCode = false;
            m_oOutputData = null;
            m_bWaitingForQuote = true;

            // Progress text is built from the resource strings and the vendor name, with the quote
            // number inserted after a space, when present, before the ForSaving text.
            string sTextToDisplay = DealerVendorResource.Strings.Queing + m_oDealerVendor.Name +
                DealerVendorResource.Strings.Quote;

            if (!string.IsNullOrEmpty(input.VendorQuote.QuoteNumber))
            {
                sTextToDisplay = sTextToDisplay + " " + input.VendorQuote.QuoteNumber;
            }
            sTextToDisplay += DealerVendorResource.Strings.ForSaving;

            ZALDETIAVendorTBox.Show(
                new System.Threading.Thread(SaveQuoteThread),
                sTextToDisplay,
                DealerVendorResource.Strings.SaveQuote, m_oDealerVendor);

            // Cleared after the wait so the field does not keep the input between saves.
            t_QuoteInputData = null;

            // A save that failed or never reported back is returned to the dirty list so it can be
            // saved again.
            if (!t_bReturnCode || m_oOutputData == null)
            {
                lock (DataLock)
                {
                    // Done under the lock because ProcessOutputData edits the same lists from the
                    // callback. The Contains check keeps at most one entry per ID.
                    m_lBackgroundQuotes.Remove(input.VendorQuote.QuoteID);
                    if (!m_lDirtyQuotes.Contains(input.VendorQuote.QuoteID))
                        m_lDirtyQuotes.Add(input.VendorQuote.QuoteID);
                }
            }

            // t_bReturnCode false forces a false result, but CheckErrorMessages still runs so a
            // captured socket exception is rethrown here.
            bReturn = CheckErrorMessages() & t_bReturnCode;

            // On success the ID stays in the background list unless the reply already marked
            // background processing complete. HasBackgroundProcesses reports it meanwhile.
            if (t_bReturnCode && bReturn)
            {
                if (m_oOutputData != null)
                {
                    output.SerializedQuoteXML = m_oOutputData.QuoteXML;
                    output.LastServerUpdate = m_oOutputData.LastServerUpdate;
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Same flow as EditQuote but checks input itself for null; input.QuoteInputData is still
        /// assumed non-null. On failure, a second message names the first failing check.
        /// </summary>
        public bool CreateNewQuote(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            bool bAllOk = true;
            if (input != null && m_oDataAccess != null && VersionIsSupported())
            {
                m_bWaitingForQuote = true;
                bool bRetVal = false;
                string sTempOut = string.Empty;
                bRetVal = m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut);
                if (bRetVal)
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.CreatingNewQuoteSeeVendorSystem,
                        DealerVendorResource.Strings.CreateNewQuote, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;
                    }
                    else
                    {
                        output.SerializedQuoteXML = null;
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                        bAllOk = false;
                    }
                }
                if (bAllOk)
                {
                    bRetVal = CheckErrorMessages();
                }
                return bRetVal;
            }

            // Causes are tested in order: null input, then missing proxy, and otherwise the
            // version check.
            ErrorMessages.AddErrorMessage("Quote Creation Failed");
            if (input == null)
            {
                ErrorMessages.AddErrorMessage("Quote creation failed due to null input.");
            }
            else if (m_oDataAccess == null)
            {
                ErrorMessages.AddErrorMessage("Quote creation failed due to null data access.");
            }
            else
            {
                // If the server was not alive at construction, m_sServerVersion is null and {0}
                // formats as an empty string.
                ErrorMessages.AddErrorMessage(string.Format("Quote creation failed due to version checks. The vendor version is {0}, while the minimum required version is {1}.", m_sServerVersion, m_sMinVersion));
            }
            return false;
        }

        /// <summary>
        /// Polls the shared wait flag every 500 ms and stops early when the server no longer
        /// answers. For example, a reply at 2.3 s is noticed on the check after the fifth sleep, at
        /// about 2.5 s.
        /// </summary>
        private void WaitingThread()
        {
            while (m_bWaitingForQuote)
            {
                Thread.Sleep(500);
                if (!IsAlive)
                    break;
            }
        }

        /// <summary>
        /// Target of the shim's QuoteClosed event; it passes the reply XML on to ProcessOutputData.
        /// </summary>
        private void es_QuoteClosed(string QuoteXML)
        {

            ProcessOutputData(QuoteXML);
        }

        private void m_oDataAccess_QuoteClosed(string QuoteXML)
        {

            ProcessOutputData(QuoteXML);
        }

        /// <summary>
        /// Parses one vendor reply, updates the quote lists and ends the current wait. Empty XML
        /// still ends the wait, leaving m_oOutputData null, which callers report as lost
        /// communication.
        /// </summary>
        private void ProcessOutputData(string OutputXML)
        {
            lock (DataLock)
            {
                m_oOutputData = null;
                if (!string.IsNullOrEmpty(OutputXML))
                {
                    m_oOutputData = new QuoteOutputData(OutputXML);

                    // Guid.Empty means the reply is not tied to a quote, so both lists are left
                    // unchanged.
                    Guid QuoteID = m_oOutputData.ProcessedQuoteID;
                    if (QuoteID != Guid.Empty)
                    {
                        if (m_oOutputData.BackgroundProcessingComplete)
                        {
                            if (m_lBackgroundQuotes.Contains(QuoteID))
                                m_lBackgroundQuotes.Remove(QuoteID);
                        }

                        // The reply's dirty flag decides list membership both ways. For example, a
                        // reply with QuoteIsDirty false removes the ID, so a later SaveQuote for
                        // it returns false.
                        if (m_oOutputData.QuoteIsDirty)
                        {
                            if (!m_lDirtyQuotes.Contains(QuoteID))
                                m_lDirtyQuotes.Add(QuoteID);
                        }
                        else
                        {
                            if (m_lDirtyQuotes.Contains(QuoteID))
                                m_lDirtyQuotes.Remove(QuoteID);
                        }
                    }
                }

                // Runs for every callback, with or without content, so the waiting loops always
                // end once the vendor answers.
                m_bWaitingForQuote = false;
            }
        }

        /// <summary>
        /// Moves the ID from the dirty list to the background list in one locked step and returns
        /// true only if it was dirty. For example, with dirty {A}, saving A gives dirty {} and
        /// background {A} and returns true; saving A again before the vendor reports it dirty
        /// returns false.
        /// </summary>
        private bool PrepareDataForSave(Guid QuoteID)
        {
            lock (DataLock)
            {
                bool bCheckForQuote = false;
                if (m_lDirtyQuotes.Contains(QuoteID))
                {
                    m_lDirtyQuotes.Remove(QuoteID);
                    m_lBackgroundQuotes.Add(QuoteID);
                    bCheckForQuote = true;
                }

                return bCheckForQuote;
            }
        }

        /// <summary>
        /// Synchronous call with no progress box and no wait: the result is the string RunFunction
        /// hands back. It neither clears ErrorMessages nor calls CheckErrorMessages, and
        /// VendorSecurityXML stays empty on any failure.
        /// </summary>
        public bool GetVendorSecurity( DealerVendorRemoteDataAccessInputParameter input,
            out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            output.VendorSecurityXML = string.Empty;

            bool bRetVal = false;
            if (m_oDataAccess != null && VersionIsSupported())
            {
            
                string sTempOut = string.Empty;
                bRetVal = m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(),
                                                out sTempOut);
                if (bRetVal)
                {
                    output.VendorSecurityXML = sTempOut;
                }
            }
            
            return bRetVal;
        }

        /// <summary>
        /// Same flow as EditQuote, but attaches its own QuoteClosed shim for the duration of the
        /// call and detaches it after the wait.
        /// </summary>
        public bool MakeTemplateChanges(DealerVendorRemoteDataAccessInputParameter input, out DealerVendorRemoteDataAccessOutputParameter output)
        {
            output = new DealerVendorRemoteDataAccessOutputParameter();
            ErrorMessages.Clear();
            bool bAllOk = true;
            if (m_oDataAccess != null && VersionIsSupported())
            {
                EventShimQuoteClosed es = new EventShimQuoteClosed(m_oDataAccess);
                es.QuoteClosed += es_QuoteClosed;

                m_bWaitingForQuote = true;
                bool bRetVal = false;
                string sTempOut = string.Empty;
                bRetVal = m_oDataAccess.RunFunction(input.QuoteInputData.GetSerialization(), out sTempOut);
                if (bRetVal)
                {
                    m_oOutputData = null;
                    ZALDETIAVendorTBox.Show(new System.Threading.Thread(WaitingThread),
                        DealerVendorResource.Strings.MakingTemplateChangesSeeVendorSystem,
                        DealerVendorResource.Strings.TemplateChanges, m_oDealerVendor);

                    if (m_oOutputData != null)
                    {
                        output.SerializedQuoteXML = m_oOutputData.QuoteXML;
                    }
                    else
                    {
                        output.SerializedQuoteXML = null;
                        ErrorMessages.AddErrorMessage(m_sServerCommunicationLost);
                        bRetVal = false;
                        bAllOk = false;
                    }
                }

                es.QuoteClosed -= es_QuoteClosed;

                if (bAllOk)
                {
                    bRetVal = CheckErrorMessages();
                }
                return bRetVal;
            }
            ErrorMessages.AddErrorMessage("" + "Template changes failed");
            return false;
        }


        /// <summary>
        /// Thread body handed to Show by SaveQuote. It sends t_QuoteInputData and polls like
        /// WaitingThread. Exceptions are caught here because the body runs as its own thread;
        /// socket exceptions are stored for CheckErrorMessages to rethrow on the calling thread.
        /// </summary>
        private void SaveQuoteThread()
        {
            try
            {
                string sTempOut = string.Empty;
                t_bReturnCode = m_oDataAccess.RunFunction(t_QuoteInputData.GetSerialization(), out sTempOut);

                if (t_bReturnCode)
                {
                    while (m_bWaitingForQuote)
                    {
                        Thread.Sleep(500);
                        if (!IsAlive)
                            break;
                    }
                }
            }
            catch (System.Net.Sockets.SocketException socketEx)
            {
                t_bReturnCode = false;
                m_oExceptionToRethrow = socketEx;
            }
            catch (Exception err)
            {
                t_bReturnCode = false;

                // Other exceptions become a message holding text, source and stack trace.
                // CheckErrorMessages drops it if the server also reports errors, since it replaces
                // the whole list.
                ErrorMessages.AddErrorMessage(err.Message + System.Environment.NewLine +
                    err.Source + System.Environment.NewLine + err.StackTrace);
            }
        }


        /// <summary>
        /// Thread body handed to Show by UpdateQuote. It builds a new ProcessMessagesForQuote
        /// request from the two hand-off fields only, then waits and handles exceptions like
        /// SaveQuoteThread.
        /// </summary>
        private void UpdateQuoteThread()
        {
            try
            {
                QuoteInputData oMyInput = new QuoteInputData(RunFunctionAction.ProcessMessagesForQuote);
                oMyInput.QuoteID = gc_gQuoteID;
                oMyInput.DealerCopyLastUpdated = gc_dtLastUpdated;

       		   string sTempOut = string.Empty;
                g_bUpdateQuoteReturnCode = m_oDataAccess.RunFunction(oMyInput.GetSerialization(), out sTempOut);
 
               if (g_bUpdateQuoteReturnCode)
                {
                    while (m_bWaitingForQuote)
                    {
                        Thread.Sleep(500);
                        if (!IsAlive)
                            break;
                    }
                }
            }
            catch (System.Net.Sockets.SocketException socketEx)
            {
                g_bUpdateQuoteReturnCode = false;
                m_oExceptionToRethrow = socketEx;
            }
            catch (Exception err)
            {
                g_bUpdateQuoteReturnCode = false;

                ErrorMessages.AddErrorMessage(err.Message + System.Environment.NewLine +
                    err.Source + System.Environment.NewLine + err.StackTrace);
            }
        }




        /// <summary>
        /// Hand-off fields between SaveQuote and SaveQuoteThread.
        /// </summary>
        bool t_bReturnCode;
        QuoteInputData t_QuoteInputData;

        /// <summary>
        /// First rethrows an exception captured by a worker thread, clearing the field beforehand
        /// so the same exception is not thrown again on the next call. Then, if the server reports
        /// an exception, it replaces the error list with the server's list, dropping messages added
        /// locally during this call, and returns false. Otherwise it returns true, even when local
        /// messages were added.
        /// </summary>
        private bool CheckErrorMessages()
        {
            if (m_oExceptionToRethrow != null)
            {
                Exception oTempRe = m_oExceptionToRethrow;
                m_oExceptionToRethrow = null;
                throw oTempRe;
            }

            bool bAllOk = true;
            if (m_oDataAccess != null && m_oDataAccess.HasException)
            {
                m_oErrorMessages = new RemoteErrorMessageList();
                m_oErrorMessages.LoadSerialization(m_oDataAccess.RemoteErrorMessages);

                bAllOk = false;
            }
            return bAllOk;
        }

        /// <summary>
        /// Set only by SaveQuoteThread and UpdateQuoteThread when they catch a SocketException.
        /// </summary>
        private Exception m_oExceptionToRethrow;

        private IVendorRemoteInterface CreateRemoteComponent(string IPAddress, int TCPPort)
        {
            return (IVendorRemoteInterface)Activator.GetObject(typeof(IVendorRemoteInterface),
                        @"tcp://" + IPAddress + ":" + TCPPort.ToString() + "/VendorSystem");
        }

        /// <summary>
        /// Returns 0 when the file is missing or its text is not an integer. int.TryParse accepts
        /// surrounding whitespace, so a file holding "9000" followed by a newline yields 9000.
        /// </summary>
        private int GetRemoteControlConnectionPort(string InstallLocation)
        {
            int Port = 0;

            string sFileName = InstallLocation + "\\" + m_sPortFileLocation;

            if (File.Exists(sFileName))
            {
                int.TryParse(System.IO.File.ReadAllText(sFileName), out Port);
            }

            return Port;
        }

        /// <summary>
        /// False whenever the parsed server version is null. Otherwise the result is
        /// ApplicationVersioning.VersionGreaterThanOrEqualTo applied to the server version and
        /// m_oMinVersion.
        /// </summary>
        private bool VersionIsSupported()
        {
            if (m_oServerVersion != null && ApplicationVersioning.VersionGreaterThanOrEqualTo(m_oServerVersion, m_oMinVersion))
            {
                return true;
            }

            return false;
        }

        private bool VersionIsSupported(RunFunctionAction action)
        {
            return true;
        }
    }
}
