using WeltaRia.WebCommon.Encryption;
namespace ZALDETIA.AutoloaderLib {
    /// <summary>
    /// Container for client associated asymmetric keys
    /// </summary>
    public class AsymmetricServerAndClientKeys {
        /// <summary>
        /// Client keypair array
        /// </summary>
        private AsymmetricKeyContainer m_oClientKeys = null;

        /// <summary>
        /// Asymmetric Public key for the server.
        /// </summary>
        private Asymmetric.PublicKey m_oServerPublicKey = null;

        /// <summary>
        /// Instantiates asymmetric server/client keys.
        /// </summary>
        public AsymmetricServerAndClientKeys( ) {
            m_oServerPublicKey = new Asymmetric.PublicKey( );
        }

        /// <summary>
        /// Instantiates asymmetric server/client keys with the clients keys loaded from the given container.
        /// </summary>
        /// <param name="clientKeys">clients asymmetric keys</param>
        public AsymmetricServerAndClientKeys( AsymmetricKeyContainer clientKeys ) {
            m_oClientKeys = clientKeys;
            m_oServerPublicKey = new Asymmetric.PublicKey( );
        }

        /// <summary>
        /// Gets or sets client key pair
        /// </summary>
        public AsymmetricKeyContainer ClientKeys {
            get {
                return m_oClientKeys;
            }
            set {
                m_oClientKeys = value;
            }
        }

        /// <summary>
        /// Gets or sets server public key
        /// </summary>
        public Asymmetric.PublicKey ServerPublicKey {
            get {
                return m_oServerPublicKey;
            }
            set {
                m_oServerPublicKey = value;
            }
        }
    }
}
