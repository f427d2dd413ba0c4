/*
 * Base for a single object saved in the SerializationWriter and SerializationReader format. Each
 * public entry point forwards to the protected abstract pair, passing CalledFromParent false when
 * it built the writer or reader itself and true when a caller supplied one; the collection bases
 * read false as meaning the reader is theirs to close.
 */
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public abstract class WELLERIABinarySerialization : IWTSBinarySerialization
    {
        #region Public Methods

        public virtual byte[] GetBinarySerialization()
        {
            return GetBinarySerialization(new SerializationWriter(),false);
        }

        public virtual byte[] GetBinarySerialization(SerializationWriter writer)
        {
            return GetBinarySerialization(writer,true);
        }

        public virtual void LoadBinarySerialization(byte[] data)
        {
            LoadBinarySerialization(new SerializationReader(data), false);
        }

        /// <summary>
        /// Passes true even though this method owns the reader, because the using blocks close both
        /// reader and stream afterwards; the caller's stream is disposed too.
        /// </summary>
        public virtual void LoadBinarySerialization(System.IO.Stream stream)
        {
            using (stream)
            {
                using (SerializationReader reader = new SerializationReader(stream))
                {
                    this.LoadBinarySerialization(reader, true);
                }
            }
        }

        public virtual void LoadBinarySerialization(SerializationReader reader)
        {
            LoadBinarySerialization(reader, true);
        }

        #endregion Public Methods
        #region Protected Abstract Methods

        protected abstract byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent);

        protected abstract void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent);

        #endregion Protected Abstract Methods

        /// <summary>
        /// The value of the node's first attribute, whatever its name; empty when it has none.
        /// </summary>
        protected string GetFirstAttributeValue(System.Xml.XmlNode node)
        {
            return node.Attributes != null && node.Attributes.Count > 0 ? node.Attributes[0].Value : string.Empty;
        }
    }
}
