/*
 * Passes a user name and password from one local process to another over a named pipe. The sending
 * side gets a pipe name from GetNewServerID, wraps the credentials and that name in a
 * UserInfoServer, and calls StartServer, which opens a single-instance pipe and waits without
 * blocking. When a client connects, the callback serializes the credentials as UserInfo XML,
 * writes them once through StreamString and closes the pipe. The receiving side calls ReadData
 * with the same name, reads one framed string and rebuilds a UserInfo from it. Both ends depend on
 * StreamString's framing: a two-byte big-endian length, then UTF-16 bytes.
 */
namespace ZALDETIA.AutoloaderLib.Credentials
{
    using System;
    using System.Globalization;
    using System.IO;
    using System.IO.Pipes;
    using System.Security.Principal;
    using System.Security.AccessControl;
    using System.Text;
    using System.Xml;

    public class NamedPipesCredentialsExchangeServer
    {
        /// <summary>
        /// Pipe opened by StartServer and released by Abort; it serves one client and is not
        /// reopened here.
        /// </summary>
        private NamedPipeServerStream m_PipeServer;
	    /// <summary>
	    /// Credentials given to StartServer, read later on the callback thread when a client
	    /// connects.
	    /// </summary>
	    private UserInfoServer m_ServerInfo;

        #region Public Methods

        public void StartServer (UserInfoServer info)
        {
            this.IsRunning = true;
            m_ServerInfo = info;

            // The only access rule added grants full control to the Windows identity running this
            // process.
            PipeSecurity ps = new PipeSecurity ();
            ps.AddAccessRule (new PipeAccessRule (WindowsIdentity.GetCurrent().Name, PipeAccessRights.FullControl, AccessControlType.Allow));

            // Pipe name is the ServerID string; at most one instance, byte mode, 1024-byte in and
            // out buffers, and Asynchronous so BeginWaitForConnection can be used.
            m_PipeServer = new NamedPipeServerStream (
                info.ServerID.ToString (),
                PipeDirection.InOut,
                1,
                PipeTransmissionMode.Byte,
                PipeOptions.Asynchronous,
                1024,
                1024,
                ps);

            // Returns at once; the callback runs when a client connects or the pipe is closed. The
            // pipe is passed as state so the callback ends the wait on that object.
            m_PipeServer.BeginWaitForConnection (this.WaitForConnectionCallBack, m_PipeServer);
        }

        #endregion Public Methods

        #region Public Properties

        public bool IsRunning { get; set; }

        public bool Aborting { get; set; }

        public static string CommandLineParamName
        {
            get { return "--oa:"; }
        }

        #endregion Public Properties

        #region Public Methods

        public static string GetNewServerID ()
        {
            // A Guid is 16 bytes, which Base64 encodes to 24 characters ending in "=="; taking the
            // first 22 drops that padding, and swapping "/" and "+" for "_" and "-" leaves a name
            // with no slash.
            return Convert.ToBase64String(Guid.NewGuid().ToByteArray()).Replace("/", "_").Replace("+", "-").Substring(0, 22);
        }

        #endregion Public Methods

        /// <summary>
        /// Sets Aborting before closing, so a callback fired by the close sees the flag and writes
        /// nothing. Calling it again or before StartServer does nothing once the pipe is null.
        /// </summary>
        public void Abort ()
        {
            this.Aborting = true;
            if (m_PipeServer != null)
            {
                if (m_PipeServer.IsConnected)
                    m_PipeServer.Disconnect();
                m_PipeServer.Close();
                m_PipeServer = null;

                this.IsRunning = false;
            }
        }

        private void WaitForConnectionCallBack (IAsyncResult iar)
        {
            try
            {
                // After Abort the callback skips the exchange entirely.
                if (!this.Aborting)
                {
                    // Get the pipe
                    NamedPipeServerStream pipeServer = (NamedPipeServerStream) iar.AsyncState;
                    // End waiting for the connection
                    pipeServer.EndWaitForConnection (iar);

			        var ss = new StreamString(m_PipeServer);
                    var info = new UserInfo ();
                    info.UserName = m_ServerInfo.UserName;
                    info.Password = m_ServerInfo.Password;

                    // Only UserName and Password cross the pipe; ServerID stays on this side.
                    ss.WriteString (info.GetSerialization ());
                    // Closing after one write means each started server hands the credentials to
                    // exactly one client.
                    pipeServer.Close ();
                    this.IsRunning = false;
                }
            }
            catch (Exception oEX)
            {
                // Failures are written to the console and not rethrown; if one happens before the
                // write, IsRunning stays true.
                Console.WriteLine (oEX.ToString ());
            }
        }
    }

    public class NamedPipesCredentialsExchangeClient
    {
        /// <summary>
        /// Connects on the local machine ("."), waiting up to timeout milliseconds, then reads
        /// exactly one framed string from the server.
        /// </summary>
        public UserInfo ReadData (string serverName, int timeout)
        {
            using (var pipeClient = new NamedPipeClientStream (".", serverName, PipeDirection.InOut, PipeOptions.None, TokenImpersonationLevel.Impersonation))
            {
                pipeClient.Connect (timeout);
                var ss = new StreamString (pipeClient);
                string sInfo = ss.ReadString ();

                pipeClient.Close ();

                // An empty reply gives a UserInfo whose UserName and Password stay null, since
                // LoadSerialization returns early on empty input.
                var info = new UserInfo (sInfo);
                return info;
            }
        }
    }

    public class UserInfoServer
    {
	    #region Constructors

	    /// <summary>
	    /// userName and password must not be null, because their Length is read below.
	    /// </summary>
	    public UserInfoServer (string userName, string password, string serverID)
	    {
	        this.UserName = userName;
	        this.Password = password;
	        this.ServerID = serverID;

	        //in the cmd line, windows is smart enough to ignore the "" if it is the full username or password, but not if it is empty
	        if (this.UserName.Length == 2 && this.UserName.StartsWith ("\"") && this.UserName.EndsWith ("\"")) //really should be empty
	        {
	            this.UserName = string.Empty;
	        }
	        if (this.Password.Length == 2 && this.Password.StartsWith ("\"") && this.Password.EndsWith ("\"")) //really should be empty
	        {
	            this.Password = string.Empty;
	        }
	    }

	    #endregion Constructors

	    #region Public Properties

	    public string UserName { get; set; }

	    public string Password { get; set; }

	    public string ServerID { get; set; }

	    #endregion Public Properties
    }

    public class UserInfo
    {
        #region Constructors

        /// <summary>
        /// Instantiates a blank version of this class.
        /// </summary>
        public UserInfo ()
        {
        }

        /// <summary>
        /// Instantiates a prepopulated version of this class from a serialization.
        /// </summary>
        public UserInfo (string serialization)
        {
            this.LoadSerialization (serialization);
        }

        #endregion Constructors

        #region Public Methods

        /// <summary>
        /// Produces indented XML with no declaration, in the form
        /// &lt;UserInfo&gt;&lt;UserName&gt;…&lt;/UserName&gt;&lt;Password&gt;…&lt;/Password&gt;&lt;/UserInfo&gt;;
        /// XmlWriter escapes characters such as "&lt;" and "&amp;" in the values.
        /// </summary>
        public string GetSerialization ()
        {
            var sb = new StringBuilder ();
            var xmlSettings = new XmlWriterSettings ();
            xmlSettings.Indent = true;
            xmlSettings.OmitXmlDeclaration = true;
            var xmlWriter = XmlWriter.Create (sb, xmlSettings);

            xmlWriter.WriteStartElement (SerializationName);

            var culture = CultureInfo.InvariantCulture;

            xmlWriter.WriteStartElement ("UserName", null);
            xmlWriter.WriteString (this.UserName);
            xmlWriter.WriteEndElement ();

            xmlWriter.WriteStartElement ("Password", null);
            xmlWriter.WriteString (this.Password);
            xmlWriter.WriteEndElement ();

            xmlWriter.WriteEndElement ();
            xmlWriter.Flush ();
            xmlWriter.Close ();

            return sb.ToString ();
        }

        public void LoadSerialization (string xml)
        {
            // Null or empty input leaves the current property values unchanged.
            if (string.IsNullOrEmpty (xml))
            {
                return;
            }

            var doc = new XmlDocument ();
            // With no resolver, the parser does not fetch external resources that the document
            // refers to.
            doc.XmlResolver = null;
            doc.LoadXml (xml);

            this.LoadSerialization (doc.DocumentElement);
        }

        /// <summary>
        /// Reads only the direct child elements of rootNode, matching names case-sensitively; the
        /// root's own name is not checked, and unknown elements are ignored.
        /// </summary>
        public void LoadSerialization (XmlNode rootNode)
        {
            var culture = CultureInfo.InvariantCulture;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "UserName":
                            // If the element appears more than once, the last one wins.
                            this.UserName = node.InnerText;
                            break;
                        case "Password":
                            this.Password = node.InnerText;
                            break;
                    }
                }
            }
        }

        #endregion Public Methods

        #region Public Properties

        public string UserName { get; set; }

        public string Password { get; set; }

        #endregion Public Properties

        #region Fields

        public const string SerializationName = "UserInfo";

        #endregion Fields
    }

    /// <summary>
    /// Frames one string per message over a stream: two length bytes, high byte first, then the
    /// string's UTF-16 little-endian bytes.
    /// </summary>
    public class StreamString
    {
        #region Fields

        private Stream ioStream;
        private UnicodeEncoding streamEncoding;

        #endregion Fields

        #region Constructors

        public StreamString (Stream ioStream)
        {
            this.ioStream = ioStream;
            streamEncoding = new UnicodeEncoding ();
        }

        #endregion Constructors

        #region Public Methods

        public string ReadString ()
        {
            int len = 0;
            // The high byte is read first; prefix bytes 1 and 44 give 1 * 256 + 44 = 300 bytes,
            // which is 150 UTF-16 characters.
            len = this.ioStream.ReadByte () * 256;
            len += this.ioStream.ReadByte ();
            var inBuffer = new byte[len];
            this.ioStream.Read (inBuffer, 0, len);

            return this.streamEncoding.GetString (inBuffer);
        }

        /// <summary>
        /// The length field is two bytes, so a payload is capped at 65535 bytes, about 32767
        /// characters.
        /// </summary>
        public int WriteString (string outString)
        {
            byte[] outBuffer = this.streamEncoding.GetBytes (outString);
            int len = outBuffer.Length;
            if (len > UInt16.MaxValue)
            {
                len = (int) UInt16.MaxValue;
            }
	        // For a 20-byte payload such as "<UserInfo>" encoded in UTF-16, the prefix bytes are 0
	        // and 20.
	        this.ioStream.WriteByte ((byte) (len / 256));
            this.ioStream.WriteByte ((byte) (len & 255));
            this.ioStream.Write (outBuffer, 0, len);
	        this.ioStream.Flush ();

            return outBuffer.Length + 2;
        }

        #endregion Public Methods
    }
}
