using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib {
    /// <summary>
    /// Class used internally to populate data for the call and serialize it into XML.
    /// </summary>
    public class KeyExchangeInputParams {
        #region stuff for serialization
        public const string SerializationName = "KeyExchangeInputParams";
        /// <summary>
        /// Instantiates both input params and out params
        /// </summary>
        public KeyExchangeInputParams( ) {
            ClientPublicKey = new WeltaRia.WebCommon.Encryption.Asymmetric.PublicKey( );
        }
        
        /// <summary>
        /// Instantiates KeyExchangeInputParams with the given serialized content.
        /// </summary>
        /// <param name="serializedInput"></param>
        public KeyExchangeInputParams( string serializedInput ) {
            LoadSerialization( serializedInput );
        }

        /// <summary>
        /// Returns the serialization of this object as XML.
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

                if ( ClientPublicKey != null ) {
                    writer.WriteStartElement( "ClientPublicKey" );
                    writer.WriteCData( ClientPublicKey.ToXml( ) );
                    writer.WriteEndElement( );
                }
                
                writer.WriteEndElement( );
                writer.Flush( );
                writer.Close( );
            }

            return sb.ToString( );

        }

        /// <summary>
        /// Restores the structure from its serialized XML string.
        /// </summary>
        /// <param name="xml"></param>
        public void LoadSerialization( string xml ) {
            if ( String.IsNullOrEmpty( xml ) )
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml( xml );
            LoadSerialization( doc.DocumentElement );
        }

        /// <summary>
        /// Restores the structure from its serialized XML stored in the given node.
        /// </summary>
        /// <param name="rootNode"></param>
        public void LoadSerialization( XmlNode rootNode ) {
            System.IFormatProvider fp = System.Globalization.CultureInfo.InvariantCulture;

            foreach ( XmlNode childNode in rootNode.ChildNodes ) {
                if ( childNode.NodeType == XmlNodeType.Element ) {
                    switch ( childNode.Name ) {
                        case "ClientPublicKey":
                            ClientPublicKey = new WeltaRia.WebCommon.Encryption.Asymmetric.PublicKey( childNode.InnerText );
                            break;
                    }
                }
            }
        }
        #endregion

        /// <summary>
        /// Gets or sets client public key.
        /// </summary>
        public WeltaRia.WebCommon.Encryption.Asymmetric.PublicKey ClientPublicKey {
            get;
            set;
        }
    }
}
