using WeltaRia.WebCommon.Encryption;

namespace ZALDETIA.AutoloaderLib {
    /// <summary>
    /// Asymmetric key container object for the key exchange calls.
    /// </summary>
    public class AsymmetricKeyContainer {
        #region private fields

        private const int KEY_SIZE = 2048;

        #endregion
        #region public fields
        /// <summary>
        /// Engine's internal structure
        /// </summary>
        private Asymmetric m_oSym;

        /// <summary>
        /// Asymmetric public key reference.
        /// </summary>
        private Asymmetric.PublicKey m_oPublicKey;

        /// <summary>
        /// Asymmetric private key reference.
        /// </summary>
        private Asymmetric.PrivateKey m_oPrivateKey;

        /// <summary>
        /// Sets or gets objects internal data
        /// </summary>
        public Asymmetric Engine {
            get {
                return m_oSym;
            }
            set {
                m_oSym = value;
            }
        }

        /// <summary>
        /// Gets public key
        /// </summary>
        public Asymmetric.PublicKey PublicKey {
            get {
                return m_oPublicKey;
            }
        }

        /// <summary>
        /// Gets private key
        /// </summary>
        public Asymmetric.PrivateKey PrivateKey {
            get {
                return m_oPrivateKey;
            }
        }

        /// <summary>
        /// Instantiates asymmetric container object with the new asymmetric container with key pairs generated during the contructor call.
        /// </summary>
        public AsymmetricKeyContainer( int KeySize) {
            this.m_oSym = new Asymmetric( KeySize );
            this.m_oSym.GenerateNewKeyset( ref this.m_oPublicKey, ref this.m_oPrivateKey );
        }
        public AsymmetricKeyContainer() : this(KEY_SIZE)
        {
        }

        #endregion
    }
}
