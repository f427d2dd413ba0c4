/*
 * Base for an item kept in a keyed collection, with the same routing as
 * WELLERIABinarySerialization: each public save or load forwards to the protected abstract pair,
 * passing CalledFromParent false for a writer or reader it built and true for one a caller
 * supplied.
 */
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Base for a single object that is stored in an WELLERIABinarySerializationDictionary. Key must be
    /// available once loading has finished.
    /// </summary>
    public abstract class WELLERIABinarySerializationWithKey : IWTSBinarySerializationWithKey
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
            LoadBinarySerialization(new SerializationReader(data),false);
        }

        public virtual void LoadBinarySerialization(SerializationReader reader)
        {
            LoadBinarySerialization(reader, true);
        }

        #endregion Public Methods
        #region Abstract Methods

        protected abstract byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent);

        protected abstract void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent);

        #endregion Abstract Methods
        #region IWTSBinarySerializationWithKey Members

        /// <summary>
        /// The dictionary base reads this right after the item loads and uses it to insert the
        /// item, so it must come from loaded data, cast to that dictionary's key type, and be
        /// unique among siblings, since a duplicate makes Dictionary.Add throw.
        /// </summary>
        public abstract object Key
        {
            get;
        }

        #endregion IWTSBinarySerializationWithKey Members
    }
}
