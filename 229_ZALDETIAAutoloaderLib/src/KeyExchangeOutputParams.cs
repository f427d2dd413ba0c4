using WeltaRia.WebCommon.Encryption;
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib {
    /// <summary>
    /// Class used internally to populate data in the key exchange call
    /// </summary>
    public class KeyExchangeOutputParams {
        #region stuff for serialization
        public const string SerializationName = "KeyExchangeOutputParams";
        /// <summary>
        /// Instantiates both output params and out params
        /// </summary>
        public KeyExchangeOutputParams(  ) {

        }
        
        /// <summary>
        /// Instantiates with the serialized XML infomation.
        /// </summary>
        /// <param name="serialization"></param>
        public KeyExchangeOutputParams( string serialization ) {
            LoadSerialization( serialization );
        }

        /// <summary>
        /// Instantiates with the given params.
        /// </summary>
        /// <param name="returnCode"></param>
        /// <param name="key"></param>
        /// <param name="keyID"></param>
        public KeyExchangeOutputParams( AutoloaderReturnCode returnCode, Asymmetric.PublicKey key, Int64 keyID ) {
            ReturnCode = returnCode;
            ServerPublicKey = key;
            KeyID = keyID;
            ServerTimestamp = DateTime.UtcNow;
        }
        /// <summary>
        /// Returns the machine-parsable serialization of the params for client API operation.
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

                writer.WriteStartElement( "ReturnCode" );
                writer.WriteString( ((int)this.ReturnCode ).ToString(fp) );
                writer.WriteEndElement( );

                if (ServerPublicKey != null) {
                    writer.WriteStartElement("ServerPublicKey");
                    writer.WriteCData(ServerPublicKey.ToXml());
                    writer.WriteEndElement();
                }

                writer.WriteStartElement( "KeyID" );
                writer.WriteString(KeyID.ToString(fp) );
                writer.WriteEndElement( );

                writer.WriteStartElement( "ServerTimestamp" );
                writer.WriteString( ServerTimestamp.ToString( "yyyy-MM-dd HH:mm:ss.ffffff", fp ) );
                writer.WriteEndElement( );

                writer.WriteEndElement( );
                writer.Flush( );
            }

            return sb.ToString( );

        }

        /// <summary>
        /// Loads output params from the immediate serialization of the call results.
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
                        case "KeyID":
                            Int64 logID;
                            if ( !Int64.TryParse( childNode.InnerText, out logID ) )
                                continue;
                            this.KeyID = logID;
                            break;
                        case "ReturnCode":
                            Int32 returnCode;
                            if ( !Int32.TryParse( childNode.InnerText, out returnCode ) )
                                continue;
                            this.ReturnCode = ( AutoloaderReturnCode )returnCode;
                            break;
                        case "ServerPublicKey":
                            this.ServerPublicKey = new WeltaRia.WebCommon.Encryption.Asymmetric.PublicKey( childNode.InnerText );
                            break;
                        case "ServerTimestamp":
                            this.ServerTimestamp = DateTime.ParseExact( childNode.InnerText, "yyyy-MM-dd HH:mm:ss.ffffff", fp );
                            break;
                    }
                }
            }
        }
        #endregion
        /// <summary>
        /// AU return code for the operation
        /// </summary>
        public AutoloaderReturnCode ReturnCode {
            get;
            set;
        }

        /// <summary>
        /// Generated key ID used throughout the exchange
        /// </summary>
        public Int64 KeyID {
            get;
            set;
        }

        /// <summary>
        /// The part of server public key that can be used directly by the client API.
        /// </summary>
        public WeltaRia.WebCommon.Encryption.Asymmetric.PublicKey ServerPublicKey {
            get;
            set;
        }

        /// <summary>
        /// server timestamp.
        /// </summary>
        public DateTime ServerTimestamp {
            get;
            set;
        }
    }
}
