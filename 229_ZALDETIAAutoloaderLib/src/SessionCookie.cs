using WeltaRia.WebCommon.Encryption;
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Serializable cookie representing an active session with the updater service.
    /// Can be freely stored on disk and transferred across restarts of the client apps.
    /// </summary>
    public class SessionCookie
    {
        /// <summary>
        /// Local key used to encrypt cookie on disk.
        /// </summary>
        private byte[] LocalEncryptionKey = new byte[] { 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00, 0x00 };

        /// <summary>
        /// Asymmetric key container (server and client parts)
        /// </summary>
        private AsymmetricServerAndClientKeys m_oKeys = null;

        /// <summary>
        /// server time diff.
        /// </summary>
        private TimeSpan m_oServerDiff;

        /// <summary>
        /// Gets or sets SessionID
        /// </summary>
        public string SessionID
        {
            get;
            set;
        }

        /// <summary>
        /// Gets or sets encryption key
        /// </summary>
        public byte[] EncryptionKey
        {
            get;
            set;
        }

        /// <summary>
        /// Name of cookie serialized element
        /// </summary>
        public const string SerializationName = "SessionCookie";

        /// <summary>
        /// Instantiates cookie object
        /// </summary>
        public SessionCookie()
        {   
        }

        /// <summary>
        /// Instantiates cookie with the initial parameters.
        /// </summary>
        /// <param name="sessionID">session ID</param>
        /// <param name="key">key for symmetric encryption of the session token</param>
        /// <remarks>
        /// session ID are usually obatined via key exchange call.
        /// </remarks>
        public SessionCookie( string sessionID, byte[] key ) {
            
            SessionID = sessionID;
            EncryptionKey = key;
        }

        /// <summary>
        /// Generates and returns session token.
        /// </summary>
        /// <returns></returns>
        public SessionToken ObtainSessionToken()
        {
            AsymmetricServerAndClientKeys oKeys = m_oKeys;
            if ( !String.IsNullOrEmpty( SessionID ) && ( oKeys != null ) ){
                StringBuilder data = new StringBuilder();
                data.Append( SessionID );
                data.Append( "|" );data.Append( ( DateTime.UtcNow + m_oServerDiff ).ToString( "yyyy-MM-dd HH:mm:ss.ffffff" ) );
                data.Append( "|" );data.Append( Guid.NewGuid( ).ToString( ) );

                Symmetric sym = new Symmetric( Symmetric.Provider.Rijndael, true );
                Data encryptedData = sym.Encrypt( new Data( data.ToString( ), Encoding.UTF8 ), new Data( this.EncryptionKey ) );

                return new SessionToken( encryptedData.Base64 );
            } else {
                return null;
            }
        }

        /// <summary>
        /// Loads keys container.
        /// </summary>
        /// <param name="keys"></param>
        public void SetKeys( AsymmetricServerAndClientKeys keys, TimeSpan serverDiff ) {
            m_oKeys = keys;
            m_oServerDiff = serverDiff;
        }

        #region Serialization
        /// <summary>
        /// Instantiates the cookie object from its serial representation.
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization( string xml ) {
            if ( String.IsNullOrEmpty( xml ) )
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml( xml );
            LoadSerialization( doc.DocumentElement );
        }
        public void LoadSerialization( XmlNode rootNode ) {
            System.IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;

            foreach ( XmlNode childNode in rootNode.ChildNodes ) {
                if ( childNode.NodeType == XmlNodeType.Element ) {
                    switch ( childNode.Name ) {
                        case "SessionID": 
                            this.SessionID = childNode.InnerText;
                            break;
                        case "EncryptionKey":
                            Symmetric sym = new Symmetric( Symmetric.Provider.Rijndael, true );
                            Data localEncryptionKeyData = new Data( LocalEncryptionKey );
                            byte[] encryptedCookieKey = Convert.FromBase64String(childNode.InnerText);
                            Data cookieKeyData = sym.Decrypt( new Data( encryptedCookieKey ), localEncryptionKeyData );
                            this.EncryptionKey = cookieKeyData.Bytes;
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns serial representation of the cookie object
        /// </summary>
        /// <returns></returns>
        public string GetSerialization( ) {
            StringBuilder sb = new StringBuilder( );
            XmlWriterSettings settings = new XmlWriterSettings( );
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            using ( XmlWriter writer = XmlWriter.Create( sb, settings ) ) {
                writer.WriteStartElement( SerializationName );
                System.IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;

                writer.WriteStartElement( "SessionID" );
                writer.WriteString( this.SessionID );
                writer.WriteEndElement( );

                if (EncryptionKey != null && EncryptionKey.Length > 0) {
                    writer.WriteStartElement("EncryptionKey");
                    Symmetric sym = new Symmetric(Symmetric.Provider.Rijndael, true);
                    Data cookieKeyData = new Data(LocalEncryptionKey);
                    Data encryptedCookieKey = sym.Encrypt(new Data(EncryptionKey), cookieKeyData);
                    writer.WriteString(encryptedCookieKey.Base64);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement( );
                writer.Flush( );
                writer.Close( );
            }

            return sb.ToString( );
        }

        #endregion
    }
}
