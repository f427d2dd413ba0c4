/*
 * Client-side data access over .NET Remoting that authenticates with a server before it forwards
 * data calls. InitializeRemoteComponent can create the TCP proxy. It then exchanges asymmetric
 * public keys, sends the user's identifiers and password encrypted with the server's key, and
 * decrypts the session key that comes back with a numeric token. SetContext copies that token and
 * key into CallContext, where every retrying public call expects them.
 * ConfigureRemotingConfigurationShared builds remoting XML of custom sink providers for a client
 * or a server, applies it, and deletes the file. Most public methods set the context, call a
 * helper, and on an invalid token refresh the token once and retry.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Net;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.User;
using ZALDETIA.UserManagement;
using ZALDETIA.CommonLibrary.DealerVendor;
using ZALDETIA.CommonLibrary.Quotation;
using System.Xml;
using System.Text;
using System.IO;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Net.Http;
using System.Runtime.Remoting.Channels.Tcp;
using FENMERO.UnitConfigurationDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemotedDataAccessSQL : ARemoteDataAccessSQL, IUserManagementDataAccess
    {

        /// <summary>
        /// Inner data access layer used for delegated calls such as GetNomenclatureTestResultData.
        /// The constructor wraps the supplied instance in RemoteDataAccessSQLLogging when logging
        /// is enabled, so calls through this field may pass through that wrapper.
        /// </summary>
        private ARemoteDataAccessSQL m_oRemoteDataAccessSQL;
        /// <summary>
        /// Remoting settings kept from construction. The address, port and server name form the
        /// proxy URL, and the same object feeds the generated remoting configuration.
        /// </summary>
        private FENMERORemotingConfiguration m_oActiveRemotingConfig;
        /// <summary>
        /// User whose UserID and MachineID are always sent in the token handshake. Its password,
        /// salt and hashed password are used only when m_oAuthenticationUser is null.
        /// </summary>
        private clsUser m_oUser;
        /// <summary>
        /// Optional second identity. When it is not null, its user name is sent encrypted, and its
        /// password, salt and hashed password replace those of m_oUser in the handshake.
        /// </summary>
        private clsUser m_oAuthenticationUser;
        /// <summary>
        /// Remote proxy from Activator.GetObject, assigned by a full initialization
        /// (GetNewTokenOnly false). A token-only refresh reuses whatever proxy is already stored
        /// here.
        /// </summary>
        private IDataAccess.IRemotedDataAccess m_oDataAccess;
        /// <summary>
        /// Directory of this assembly, worked out in the constructor. It is the fallback folder for
        /// the temporary remoting configuration file.
        /// </summary>
        private string m_sAppPath;
        /// <summary>
        /// Set only after RevokeAuthenticationToken returns, so Dispose stops revoking once a
        /// revoke has succeeded.
        /// </summary>
        private bool m_bDisposed;

        /// <summary>
        /// Holds the client key pair and, after the key exchange, the server public key. It is
        /// created once per instance, so token refreshes keep the same client keys.
        /// </summary>
        private AsymmetricServerAndClientKeys m_oAsymmetricEncryption;
        /// <summary>
        /// Token returned by GetAuthenticationToken. It keeps the long default of 0 until the first
        /// handshake finishes and is replaced on every refresh.
        /// </summary>
        private long m_iToken;
        /// <summary>
        /// Per-instance identifier sent encrypted in every handshake. It is generated only in the
        /// constructor, so refreshes send the same value.
        /// </summary>
        private Guid m_gKeyIndentifier;
        /// <summary>
        /// Guards the handshake and SetContext. A C# lock is reentrant on the same thread, so the
        /// SetContext calls made inside InitializeRemoteComponent do not block on the lock that
        /// method already holds.
        /// </summary>
        private object m_oInitializeLocker = new object();

        /// <summary>
        /// Session key decrypted from the handshake reply. It is null while a handshake is running
        /// and is published to CallContext by SetContext.
        /// </summary>
        private byte[] m_btEncryptionKey;

        /// <summary>
        /// Stores the users and the configuration and prepares the key objects and identifier. The
        /// constructor itself neither creates the proxy nor asks for a token; both come from
        /// InitializeRemoteComponent.
        /// </summary>
        public RemotedDataAccessSQL(clsUser user,ARemoteDataAccessSQL RemoteDataAccessSQL,clsUser AuthenticationUser, FENMERORemotingConfiguration activeRemotingConfig)
        {
            this.m_oUser = user;
            this.m_oAuthenticationUser = AuthenticationUser;

            // Decorating the inner layer here means every delegated call goes through the logging
            // wrapper without each call site checking the setting.
            if (activeRemotingConfig.LoggingEnabled)
            {
                m_oRemoteDataAccessSQL = new RemoteDataAccessSQLLogging(RemoteDataAccessSQL);
            }
            else
            {
                m_oRemoteDataAccessSQL = RemoteDataAccessSQL;
            }

            m_oActiveRemotingConfig = activeRemotingConfig;
            // Assembly.Location is a full file path, so GetDirectoryName on the next line drops
            // the file name; for example C:\App\RemoteDataAccessSQL.dll becomes C:\App.
            m_sAppPath = typeof(RemotedDataAccessSQL).Assembly.Location;
            m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath);

            m_gKeyIndentifier = Guid.NewGuid();
            m_oAsymmetricEncryption = new AsymmetricServerAndClientKeys(new AsymmetricKeyContainer());
        }
        /// <summary>
        /// Runs the authentication handshake while holding the lock. With GetNewTokenOnly true it
        /// skips proxy creation and reuses m_oDataAccess, which is how the public methods recover
        /// from a rejected token. With false it first rebuilds the remoting configuration and the
        /// proxy. The outcome is a new token and session key, stored in fields, pushed to
        /// CallContext and handed to RemotedUnitConfigurationDataAccess.
        /// </summary>
        private void InitializeRemoteComponent(bool GetNewTokenOnly)
        {
            lock (m_oInitializeLocker)
            {
                if (!GetNewTokenOnly)
                {
                    // Creating the proxy also reapplies the client remoting configuration, so the
                    // custom sinks are registered before any handshake call goes out.
                    m_oDataAccess = CreateRemoteComponent(m_oActiveRemotingConfig.IPAddress, m_oActiveRemotingConfig.PortNumber);
                }
                // Clearing the key before the first SetContext means the handshake calls run with
                // the previous token and a null key in the call context, not with a key from an
                // earlier session.
                m_btEncryptionKey = null;
                byte[] encryptedKey = null;


                // Publishes that cleared state before the key exchange and the token request run.
                SetContext();

                //get the server's public key(I don't trust the firewall)
                ExchangePublicKeysWithServer();

                //This object will always be there we will not check to see if it exists
                byte[] userID = m_oAsymmetricEncryption.ClientKeys.Engine.Encrypt(new Data(m_oUser.UserID.ToByteArray()), m_oAsymmetricEncryption.ServerPublicKey).Bytes;

                // Null when there is no authentication user, so in that case the server receives
                // no user name.
                byte[] authenticationUserInfo = m_oAuthenticationUser == null ? null : m_oAsymmetricEncryption.ClientKeys.Engine.Encrypt(new Data(m_oAuthenticationUser.UserName, System.Text.Encoding.UTF8), m_oAsymmetricEncryption.ServerPublicKey).Bytes;

                //At minimum impersonation will be done using the MachineID (not valid outside the custom sinks)
                byte[] machineID = m_oAsymmetricEncryption.ClientKeys.Engine.Encrypt(new Data(m_oUser.MachineID.ToByteArray()), m_oAsymmetricEncryption.ServerPublicKey).Bytes;

                //This will be used to authenticate the user or used to impersonate the authentication user
                String password = m_oAuthenticationUser != null ? m_oAuthenticationUser.Password : m_oUser.Password;
                // Stays null when the chosen password is null. The salt and hashed password are
                // still passed, so the server can receive them with a null password.
                byte[] encryptedPassword = null;
                // Salt and hashed password come from the same user as the password, so the three
                // values always describe one identity.
                byte[] salt = m_oAuthenticationUser != null ? m_oAuthenticationUser.Salt : m_oUser.Salt;
                byte[] hashedPassword = m_oAuthenticationUser != null ? m_oAuthenticationUser.HashedPassword : m_oUser.HashedPassword;
                //if statement is set to prevent the Paradigm client from sending null and the WebServices from failing with a Null Reference Exception
                if (password != null)
                {
                    encryptedPassword = m_oAsymmetricEncryption.ClientKeys.Engine.Encrypt(new Data(password, System.Text.Encoding.UTF8), m_oAsymmetricEncryption.ServerPublicKey).Bytes;
                }

                //KeyIndentifier is a random string my the client that is used to identify an RSA key set for the impersonation.						
                byte[] encyptedKeyIdentifier = m_oAsymmetricEncryption.ClientKeys.Engine.Encrypt(new Data(this.m_gKeyIndentifier.ToByteArray()), m_oAsymmetricEncryption.ServerPublicKey).Bytes;
                // The token is the return value, and the session key arrives in encryptedKey.
                // Every argument except salt and hashedPassword was encrypted above with the
                // server's public key, or is null.
                m_iToken = this.m_oDataAccess.GetAuthenticationToken(userID, authenticationUserInfo, encryptedPassword, salt, hashedPassword, machineID, encyptedKeyIdentifier, out encryptedKey);

                // Decrypting with this client's private key relies on the earlier exchange having
                // given the server this instance's public key. The decrypted bytes become
                // m_btEncryptionKey.
                m_btEncryptionKey = m_oAsymmetricEncryption.ClientKeys.Engine.Decrypt(new Data(encryptedKey), m_oAsymmetricEncryption.ClientKeys.PrivateKey).Bytes;

                // The second publish replaces the null key with the new token and key, so calls
                // made after the handshake carry the fresh credentials.
                SetContext();

                //Configure IRemotedUnitConfigurationDataAccess because it don't use the ActiveConnection object
                FENMERO.UnitConfigurationDataAccess.RemotedUnitConfigurationDataAccess.SetStaticProps(this.m_iToken, this.m_btEncryptionKey);


            }
        }

        /// <summary>
        /// Copies the current token and key into CallContext under the names Token and
        /// EncryptionKey. CallContext.SetData stores data for the calling thread's context, so each
        /// public method calls this first. Without it, a call on a thread other than the one that
        /// ran the handshake would not carry these values.
        /// </summary>
        private void SetContext()
        {
            // The lock makes a caller wait while a handshake is running, so the token and key it
            // publishes come from the same handshake.
            lock (m_oInitializeLocker)
            {
                CallContext.SetData("Token", m_iToken);
                CallContext.SetData("EncryptionKey", m_btEncryptionKey);
            }
        }

        /// <summary>
        /// Applies the client-side remoting configuration before asking for the proxy, so the
        /// custom client sinks are in place for the channel the proxy uses. Activator.GetObject
        /// only builds a transparent proxy; the server is contacted on the first method call.
        /// </summary>
        private IRemotedDataAccess CreateRemoteComponent(String IPAddress, int TCPPort)
        {
            ConfigureRemotingConfigurationShared(false, m_oActiveRemotingConfig, null, m_sAppPath);
            return (IRemotedDataAccess)Activator.GetObject(typeof(IRemotedDataAccess), "tcp://" + IPAddress + ":" + TCPPort.ToString() + "/" + m_oActiveRemotingConfig.ServerName);
        }

        /// <summary>
        /// Shared by client and server. It turns the settings into remoting XML, writes that to a
        /// randomly named file, loads it with RemotingConfiguration.Configure, and deletes the file
        /// afterwards. A file is needed because Configure takes a file name, not XML text. Only the
        /// server sink settings include the connection string; the client path passes null.
        /// </summary>
        public static void ConfigureRemotingConfigurationShared(bool ForServer, FENMERORemotingConfiguration FENMERORemotingConfiguration, String CenterpointOrFENMEROConnectionString, String ApplicationPath)
        {
            string sTempContent = GenerateRemotingConfigurationTempFileContent(ForServer, FENMERORemotingConfiguration, CenterpointOrFENMEROConnectionString);

            // GetRandomFileName returns a random short name, so separate configurations do not
            // overwrite each other's files.
            string sFileName = Path.GetRandomFileName();
            string sFullPath = null;
            string possibleFolder = null;
            bool success = false;

            // First try saving in the OS temp folder, which is less likely to have access restrictions
            try
            {
                // Only UnauthorizedAccessException leads to the fallback; any other error from
                // this attempt propagates to the caller. Directory.CreateDirectory does nothing if
                // the folder already exists.
                possibleFolder = Path.Combine(Path.GetTempPath(), "FENMEROParadigmRemoting");
                if (!Directory.Exists(possibleFolder))
                {
                    Directory.CreateDirectory(possibleFolder);
                }

                sFullPath = possibleFolder + "\\" + sFileName;
                File.WriteAllText(sFullPath, sTempContent);
                success = true;
            }
            catch (UnauthorizedAccessException)
            {
                // If permissions denied when saving, fall back to saving in the same folder where the executing assembly is
                // Just wait and try there.
            }

            // If getting permissions issues, try the next approach...
            if (!success)
            {
                // The fallback writes beside the assembly. If this is denied as well, the wrapped
                // exception names both folders that were tried.
                try
                {
                    // Save a temp file named the same as the random file name as the assembly
                    sFullPath = ApplicationPath + "\\" + sFileName;
                    File.WriteAllText(sFullPath, sTempContent);
                    success = true;
                }
                catch (UnauthorizedAccessException e)
                {
                    // Could not save to OS temp folder or same folder as the executing assembly
                    // Permission denied in both cases - give up
                    throw new Exception("Failed to the save remoting configuration temp file. Tried saving to " + possibleFolder + " and " + ApplicationPath + ".", e);
                }
            }

            // Set the configuration file
            RemotingConfiguration.Configure(sFullPath, false);

            //Delete the temporary file
            File.Delete(sFullPath);
        }
        #region Setup Channels
        /// <summary>
        /// Builds the XML in memory with this nesting: configuration, system.runtime.remoting, an
        /// optional customErrors for the server, application, channels, channel, then
        /// serverProviders or clientProviders. The last of these holds the sink providers in a
        /// fixed order.
        /// </summary>
        private static string GenerateRemotingConfigurationTempFileContent(bool forServer, FENMERORemotingConfiguration fenmeroRemotingConfiguration, string Centerpoint4OrFENMEROConnectionString)
        {
            string sServerOrClient = forServer ? "Server" : "Client";

            StringBuilder sb = new StringBuilder();

            using (XmlWriter myXmlTextWriter = XmlWriter.Create(sb, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings()))
            {
                
                myXmlTextWriter.WriteStartElement("configuration");

                myXmlTextWriter.WriteStartElement("system.runtime.remoting");

                if (forServer)
                {
                    // customErrors mode off makes the remoting server return full exception
                    // details to remote callers instead of a generic error.
                    myXmlTextWriter.WriteStartElement("customErrors");
                    myXmlTextWriter.WriteAttributeString("mode", "off");
                    myXmlTextWriter.WriteEndElement();
                }

                myXmlTextWriter.WriteStartElement("application");

                myXmlTextWriter.WriteStartElement("channels");

                myXmlTextWriter.WriteStartElement("channel");
                // ref tcp selects the built-in TCP channel template. Only the server binds the
                // configured port; the client channel gets no port and an empty name.
                myXmlTextWriter.WriteAttributeString("ref", "tcp");

                if (forServer)
                {
                    myXmlTextWriter.WriteAttributeString("port", fenmeroRemotingConfiguration.PortNumber.ToString());
                }

                myXmlTextWriter.WriteAttributeString("name", forServer ? fenmeroRemotingConfiguration.ServerName : String.Empty);

                //The client needs to suppress channel data because the client has a
                //channel and a server provider which wont work
                myXmlTextWriter.WriteAttributeString("suppressChannelData", "true");

                // Providers inside this element form the sink chain in the order written, so
                // reordering the calls below changes the order in which the sinks handle each
                // message.
                myXmlTextWriter.WriteStartElement(forServer ? "serverProviders" : "clientProviders");

                if (forServer)
                {
                    // On the server the authentication, encryption and compression providers come
                    // before the formatter and so handle the raw stream. The logging provider
                    // comes after the formatter.
                    GenerateAuthenticationProviderConfiguration(sServerOrClient, myXmlTextWriter);
                    GenerateEncryptionProviderConfiguration(sServerOrClient, myXmlTextWriter, fenmeroRemotingConfiguration, Centerpoint4OrFENMEROConnectionString);
                    GenerateCompressionProviderConfiguration(sServerOrClient, myXmlTextWriter, fenmeroRemotingConfiguration, Centerpoint4OrFENMEROConnectionString);
                    GenerateBinaryFormatterConfiguration(myXmlTextWriter, forServer);
                    GenerateLoggingProviderConfiguration(myXmlTextWriter, Centerpoint4OrFENMEROConnectionString, fenmeroRemotingConfiguration);

                }
                else
                {
                    // On the client the formatter is first, so each call is serialized before the
                    // stream passes through the authentication, compression and encryption sinks,
                    // in that order.
                    GenerateBinaryFormatterConfiguration(myXmlTextWriter, forServer);
                    GenerateAuthenticationProviderConfiguration(sServerOrClient, myXmlTextWriter);
                    // The compression provider gets an empty connection string here; for the
                    // client it is never written either way.
                    GenerateCompressionProviderConfiguration(sServerOrClient, myXmlTextWriter, fenmeroRemotingConfiguration, String.Empty);
                    GenerateEncryptionProviderConfiguration(sServerOrClient, myXmlTextWriter, fenmeroRemotingConfiguration, Centerpoint4OrFENMEROConnectionString);
                }

                // These six closes end providers, channel, channels, application,
                // system.runtime.remoting and configuration. The count must match the start
                // elements above; the optional customErrors is already closed inside its own
                // branch.
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.Flush();
                myXmlTextWriter.Close();
            }

            // The StringBuilder holds the complete document only after the writer has been flushed
            // and closed above.
            return sb.ToString();
        }

        /// <summary>
        /// Adds the binary formatter. On the server, typeFilterLevel Low restricts which types
        /// deserialization accepts. includeVersions false leaves assembly versions out of type
        /// names in the stream.
        /// </summary>
        private static void GenerateBinaryFormatterConfiguration(XmlWriter myXmlTextWriter, bool forServer)
        {
            myXmlTextWriter.WriteStartElement("formatter");
            myXmlTextWriter.WriteAttributeString("ref", "binary");

            if (forServer)
            {
                myXmlTextWriter.WriteAttributeString("typeFilterLevel", "Low");
            }

            // limit versions to minimize bloat of stream - including versions can add as much 
            // as 100K to each call
            myXmlTextWriter.WriteAttributeString("includeVersions", "false");

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Adds the authentication sink. Every custom provider uses the same provider class, and
        /// customSinkType names the sink; for example, Client yields CustomClientSinkProvider
        /// wrapping AuthenticationClientSink.
        /// </summary>
        private static void GenerateAuthenticationProviderConfiguration(String ServerOrClient, XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("provider");
            myXmlTextWriter.WriteAttributeString("type", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.Custom" + ServerOrClient + "SinkProvider,  RemoteDataAccessSQL");
            myXmlTextWriter.WriteAttributeString("customSinkType", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.Authentication" + ServerOrClient + "Sink,  RemoteDataAccessSQL");

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Adds the compression sink with its settings under customData. The compression type is
        /// written as its integer enum value, so a member with value 2 gives value="2", and the
        /// ratio is written as text. The server version also gets the connection string.
        /// </summary>
        private static void GenerateCompressionProviderConfiguration(String ServerOrClient, XmlWriter myXmlTextWriter, FENMERORemotingConfiguration FENMERORemotingConfiguration, String CenterpointOrFENMEROConnectionString)
        {
            myXmlTextWriter.WriteStartElement("provider");
            myXmlTextWriter.WriteAttributeString("type", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.Custom" + ServerOrClient + "SinkProvider,  RemoteDataAccessSQL");
            myXmlTextWriter.WriteAttributeString("customSinkType", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.Compression" + ServerOrClient + "Sink,  RemoteDataAccessSQL");
            myXmlTextWriter.WriteStartElement("customData");

            myXmlTextWriter.WriteStartElement("compressiontype");
            myXmlTextWriter.WriteAttributeString("value", Convert.ToInt32(FENMERORemotingConfiguration.CompressionType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("compressionratio");
            myXmlTextWriter.WriteAttributeString("value", FENMERORemotingConfiguration.CompressionRatio.ToString());
            myXmlTextWriter.WriteEndElement();

            // The string test depends on callers passing exactly Server or Client, which is what
            // GenerateRemotingConfigurationTempFileContent passes.
            if (ServerOrClient == "Server")
            {
                myXmlTextWriter.WriteStartElement("sqlconnection");
                myXmlTextWriter.WriteAttributeString("value", CenterpointOrFENMEROConnectionString);
                myXmlTextWriter.WriteEndElement();

            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Adds the encryption sink. customData carries the connection string on the server only,
        /// and on both sides the encryption status as its integer value.
        /// </summary>
        private static void GenerateEncryptionProviderConfiguration(String ServerOrClient, XmlWriter myXmlTextWriter, FENMERORemotingConfiguration FENMERORemotingConfiguration, String CenterpointOrFENMEROConnectionString)
        {
            myXmlTextWriter.WriteStartElement("provider");
            myXmlTextWriter.WriteAttributeString("type", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.Custom" + ServerOrClient + "SinkProvider,  RemoteDataAccessSQL");
            myXmlTextWriter.WriteAttributeString("customSinkType", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.Encryption" + ServerOrClient + "Sink,  RemoteDataAccessSQL");
            myXmlTextWriter.WriteStartElement("customData");


            if (ServerOrClient == "Server")
            {
                myXmlTextWriter.WriteStartElement("sqlconnection");
                myXmlTextWriter.WriteAttributeString("value", CenterpointOrFENMEROConnectionString);
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteStartElement("encryptionstatus");
            myXmlTextWriter.WriteAttributeString("value", Convert.ToInt32(FENMERORemotingConfiguration.EncryptionStatus).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Server-only logging sink taken from another assembly, configured with the connection
        /// string and logging flags. Booleans are written through ToString, giving True or False.
        /// </summary>
        private static void GenerateLoggingProviderConfiguration(XmlWriter myXmlTextWriter, String CenterpointOrFENMEROConnectionString, FENMERORemotingConfiguration FENMERORemotingConfiguration)
        {
            myXmlTextWriter.WriteStartElement("provider");
            myXmlTextWriter.WriteAttributeString("type", "ZALDETIA.RemoteDataAccessSQL.CustomSinks.CustomServerSinkProvider,  RemoteDataAccessSQL");
            myXmlTextWriter.WriteAttributeString("customSinkType", "ZALDETIA.RemoteSQLAccess.ServerFunctionLogSink,  RemoteSQLAccess");
            myXmlTextWriter.WriteStartElement("customData");

            myXmlTextWriter.WriteStartElement("sqlconnection");
            myXmlTextWriter.WriteAttributeString("value", CenterpointOrFENMEROConnectionString);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LogAllFunctions");
            myXmlTextWriter.WriteAttributeString("value", FENMERORemotingConfiguration.LogAllFunctions.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LoggingEnabled");
            myXmlTextWriter.WriteAttributeString("value", FENMERORemotingConfiguration.LoggingEnabled.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("LogFunctionData");
            myXmlTextWriter.WriteAttributeString("value", FENMERORemotingConfiguration.LogFunctionData.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ExcludedFunctionLoggingTypes");
            myXmlTextWriter.WriteStartAttribute("value");
            // Each number is written followed by a comma, so a list of 3 and 7 gives value="3,7,"
            // and an empty list gives an empty attribute.
            foreach (int iExcludedIndex in FENMERORemotingConfiguration.ExcludedFunctionLoggingTypes)
            {
                myXmlTextWriter.WriteRaw(iExcludedIndex.ToString());
                myXmlTextWriter.WriteRaw(",");
            }
            myXmlTextWriter.WriteEndAttribute();
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("IncludedFunctionLoggingTypes");
            myXmlTextWriter.WriteStartAttribute("value");
            // Uses the same comma-terminated format as the excluded list above.
            foreach (int iIncludedIndex in FENMERORemotingConfiguration.IncludedFunctionLoggingTypes)
            {
                myXmlTextWriter.WriteRaw(iIncludedIndex.ToString());
                myXmlTextWriter.WriteRaw(",");
            }
            myXmlTextWriter.WriteEndAttribute();
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
        }
        #endregion

        #region Finalization

        /// <summary>
        /// Revokes the server token. m_bDisposed is set only after RevokeAuthenticationToken
        /// returns, and every exception is swallowed. A failed revoke, including one against a null
        /// proxy when no full initialization ran, therefore leaves the flag false for a later
        /// attempt.
        /// </summary>
        public override void Dispose()
        {
            try
            {
                if (!m_bDisposed)
                {
                    this.m_oDataAccess.RevokeAuthenticationToken();
                    this.m_bDisposed = true;
                }
            }
            catch
            { }
        }

        /// <summary>
        /// This class keeps no cache, so both clear methods do nothing.
        /// </summary>
        public override void ClearCache()
        { }

        public override void ClearPKCache()
        { }
        #endregion

        /// <summary>
        /// Passed straight to the inner layer, which may be the logging wrapper, without SetContext
        /// or the token retry the other calls use.
        /// </summary>
        public override NomenclaturePKTestResultData GetNomenclatureTestResultData(int id)
        {
            return this.m_oRemoteDataAccessSQL.GetNomenclatureTestResultData(id);
        }
        /// <summary>
        /// Get Dealer vendor name 
        /// </summary>
        /// <param name="VendorID">Vendor id</param>
        /// <param name="conn">The sql connection</param>
        /// <param name="trans">The sql transaction</param>
        /// <returns>Returns the Vendor name</returns>
      
        public override string GetDealerVendorName(int VendorID, SqlConnection conn, SqlTransaction trans)
        {
            // conn and trans are not passed on; the name comes through the overload below and its
            // token handling.
            return GetDealerVendorName(VendorID);            
        }
        /// <summary>
        /// Get Dealer vendor name 
        /// </summary>        
        /// <param name="VendorID">Vendor id</param>
        /// <returns>Returns the Vendor name</returns>
        public override string GetDealerVendorName(int VendorID)
        {
            // Pattern shared by the methods below: publish the context, call the helper, and if
            // InvalidToken reports a rejected token, fetch a new token on the existing proxy and
            // try once more. A second rejection throws the exception built by CommonFunctions
            // instead of returning a result.
            SetContext();
            string result = GetDealerVendorNameP(VendorID);
            // The token is checked after the call, so the first result is discarded whenever the
            // token was rejected.
            if (InvalidToken())
            {
                // true keeps the current proxy and renews only the token and session key.
                // InitializeRemoteComponent publishes them to CallContext before the retry.
                InitializeRemoteComponent(true);
                result = GetDealerVendorNameP(VendorID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override DateTime GetUserLastUpdated(Guid userId)
        {
            SetContext();

            // The first attempt runs with whatever token the context held. result is replaced
            // wholesale if a retry happens.
            DateTime result = GetUserLastUpdatedP(userId);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetUserLastUpdatedP(userId);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override void UpdateChildQuoteFlag(Guid quotationID, int childQuotesCount)
        {
            SetContext();

            // For this void update the helper runs a second time after a refresh. Nothing from the
            // first attempt is compared or kept.
            UpdateChildQuoteFlagP(quotationID, childQuotesCount);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                UpdateChildQuoteFlagP(quotationID, childQuotesCount);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        public override DealerVendorDefinitionList GetVendorList()
        {
            SetContext();

            // If the token was rejected, the list from the first call is dropped and the retry's
            // list is returned.
            DealerVendorDefinitionList result = GetVendorListP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetVendorListP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override DealerVendorPOList GetDealerVendorPOData(bool GeneratePOs, Guid QuoteID, List<int> ids)
        {
            SetContext();

            // GeneratePOs, QuoteID and the same ids list instance are passed to both attempts.
            DealerVendorPOList result = GetDealerVendorPODataP(GeneratePOs, QuoteID, ids);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetDealerVendorPODataP(GeneratePOs, QuoteID, ids);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override WorkflowStatusList LoadWorkflowStatus(int type)
        {
            SetContext();


            // Uses the same refresh-and-retry flow for the workflow status list.
            WorkflowStatusList result = LoadWorkflowStatusP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = LoadWorkflowStatusP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override WorkflowGrpList LoadWorkflowGroup()
        {
            SetContext();


            // Workflow groups load through the same single retry. A second token failure throws
            // rather than returning a partial list.
            WorkflowGrpList result = LoadWorkflowGroupP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = LoadWorkflowGroupP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }
            return result;
        }
        public override void LoadEnvironmentInfo(ref Guid ParadigmGuid)
        {
            SetContext();
            // Each attempt overwrites the ref parameter. After a second rejection it holds the
            // value from the retry when the exception propagates.
            ParadigmGuid = LoadEnvironmentInfoP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                ParadigmGuid = LoadEnvironmentInfoP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
        }
        public override byte[] FillQuoteAttachmentData(Guid AttachmentId, Guid QuoteId, string attachmentHashCode)
        {
            SetContext();
            // Packs the attachment ID, quote ID and hash code into one QuoteAttachmentBase, and
            // the same instance is passed to both attempts.
            QuoteAttachmentBase result = new QuoteAttachmentBase();
            result.QuoteID = QuoteId;
            result.AttachmentID = AttachmentId;
            result.AttachmentHashCode = attachmentHashCode;

            byte[] data = FillQuoteAttachmentDataP(result);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                data = FillQuoteAttachmentDataP(result);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }
            return data;
        }

        public override bool ClientHasUserWithTwoStepSecurity(Guid clientID)
        {

            bool result = false;
            SetContext();
            result = ClientHasUserWithTwoStepSecurityP(clientID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = ClientHasUserWithTwoStepSecurityP(clientID);
                if (InvalidToken())
                {
                    // The caller never sees this false value, because the exception thrown next
                    // replaces any return.
                    result = false;
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return result;

        }
        public override WorkflowList GetAllWorkflows(bool bCustomProcess)
        {
            SetContext();
            WorkflowList result = null;

            // The initial null is always replaced by the first call before the token check.
            result = GetAllWorkflowsP(bCustomProcess);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetAllWorkflowsP(bCustomProcess);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }

            return result;
        }
        public override Workflow GetWorkflow(int workflowID)
        {
            SetContext();
            Workflow result = null;

            // A single workflow by ID, with the same one-refresh limit.
            result = GetWorkflowP(workflowID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetWorkflowP(workflowID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override int SaveWorkflow(Workflow oWorkflow)
        {
            SetContext();
            int result = -1;

            // The initial -1 is always overwritten by the helper's return value before the method
            // returns.
            result = SaveWorkflowP(oWorkflow);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = SaveWorkflowP(oWorkflow);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override bool DeleteWorkflow(int iWorkflowID)
        {
            SetContext();
            Boolean result = false;

            // A delete is sent again after a refresh, and the retry's boolean is the one returned.
            result = DeleteWorkflowP(iWorkflowID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = DeleteWorkflowP(iWorkflowID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override TaskList GetAllTasks(bool customProcess)
        {
            SetContext();
            TaskList result = null;

            // customProcess is forwarded unchanged to both attempts.
            result = GetAllTasksP(customProcess);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetAllTasksP(customProcess);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;


        }
        public override int SaveTask(Task oTask)
        {
            SetContext();
            int result = -1;

            // The initial -1 is overwritten by the first call, and again by the second if the
            // token was rejected.
            result = SaveTaskP(oTask);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = SaveTaskP(oTask);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override WorkflowGroupList GetAllWorkflowGroups()
        {
            SetContext();
            WorkflowGroupList result = null;

            // The group list comes from the retry whenever the first token was rejected.
            result = GetAllWorkflowGroupsP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetAllWorkflowGroupsP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override WorkflowGroup GetWorkflowGroup(int groupID)
        {
            SetContext();
            WorkflowGroup result = null;

            // groupID is forwarded as given on both attempts.
            result = GetWorkflowGroupP(groupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetWorkflowGroupP(groupID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override int SaveWorkflowGroup(WorkflowGroup oGroup)
        {
            SetContext();
            int result = -1;

            // Save results follow the same rule: the returned int comes from the last attempt
            // made.
            result = SaveWorkflowGroupP(oGroup);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = SaveWorkflowGroupP(oGroup);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override int GetCountTasksWithWorkflowGroup(int groupID)
        {
            SetContext();
            int result = 0;

            // The count starts at 0 but is always replaced by the helper's value.
            result = GetCountTasksWithWorkflowGroupP(groupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetCountTasksWithWorkflowGroupP(groupID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override int GetCountTasksWithTaskID(int taskID)
        {
            SetContext();
            int result = 0;

            // The count for a task ID goes through the same single retry.
            result = GetCountTasksWithTaskIDP(taskID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetCountTasksWithTaskIDP(taskID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override bool DeleteWorkflowGroup(int groupID)
        {
            SetContext();
            bool result = false;

            // Group deletion returns the boolean from the last attempt.
            result = DeleteWorkflowGroupP(groupID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = DeleteWorkflowGroupP(groupID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override bool DeleteTask(int taskID)
        {
            SetContext();
            bool result = false;

            // Task deletion mirrors group deletion: one refresh, then an exception.
            result = DeleteTaskP(taskID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = DeleteTaskP(taskID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override Workflow FindWorkflow(QuoteWFInfo oQuote)
        {
            SetContext();
            Workflow result = null;

            // The same QuoteWFInfo instance is passed to both lookup attempts.
            result = FindWorkflowP(oQuote);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = FindWorkflowP(oQuote);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override bool SaveQuoteWFInfo(QuoteWFInfo oQuote)
        {
            SetContext();
            bool result = false;

            // The same QuoteWFInfo object is saved again if the first token was rejected.
            result = SaveQuoteWFInfoP(oQuote);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = SaveQuoteWFInfoP(oQuote);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override bool DeleteQuoteWFInfo(Guid quoteID)
        {
            SetContext();
            bool result = false;

            // The delete by quote ID is repeated once after a refresh.
            result = DeleteQuoteWFInfoP(quoteID);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = DeleteQuoteWFInfoP(quoteID);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }


            return result;
        }
        public override QuoteWFInfoList GetAllQuoteWFInfos()
        {
            SetContext();
            QuoteWFInfoList result = null;

            // Fetches every workflow info entry, with the single refresh.
            result = GetAllQuoteWFInfosP();
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetAllQuoteWFInfosP();
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }

            }

            return result;
        }
        public override QuoteWFInfoList GetQuoteWFInfosForUser(Guid userID, bool manufacturer
                                    , int iStartIndex, int iPageLength, QuoteWFInfoSortOptions eOption)
        {
            SetContext();
            QuoteWFInfoList result = null;

            // Start index and page length are forwarded unchanged; for example 40 and 20 reach
            // both attempts as 40 and 20, with no range check here.
            result = GetQuoteWFInfosForUserP(userID, manufacturer, iStartIndex, iPageLength, eOption);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetQuoteWFInfosForUserP(userID, manufacturer, iStartIndex, iPageLength, eOption);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override QuoteTaskList GetQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, bool bShowInactive, bool bShowFinished, int iStartIndex, int iPageLength, QuoteTaskSortOptions eOption)
        {
            SetContext();
            QuoteTaskList result = null;

            // All eight filter and paging arguments, including the groupIDs list instance, reach
            // both attempts unchanged.
            result = GetQuoteTasksForUserP(userID, manufacturer, groupIDs, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetQuoteTasksForUserP(userID, manufacturer, groupIDs, bShowInactive, bShowFinished, iStartIndex, iPageLength, eOption);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
        public override QuoteTaskList GetCustomProcessQuoteTasksForUser(Guid userID, bool manufacturer, List<int> groupIDs, List<int> brandIDs, List<int> salesTerritories)
        {
            SetContext();
            QuoteTaskList result = null;

            // Last of the retrying calls. The three ID lists are forwarded as given to both
            // attempts.
            result = GetCustomProcessQuoteTasksForUserP(userID, manufacturer, groupIDs, brandIDs, salesTerritories);
            if (InvalidToken())
            {
                InitializeRemoteComponent(true);
                result = GetCustomProcessQuoteTasksForUserP(userID, manufacturer, groupIDs, brandIDs, salesTerritories);
                if (InvalidToken())
                {
                    throw CommonFunctions.CreateInvalidTokenMessageException();
                }
            }
            return result;
        }
    }
}
