/*
 * Base for objects whose save and load take an IWTSBinarySerializationTag that is passed unchanged
 * to the subclass's protected pair. Saving can target a file or a caller's writer; loading can
 * read a stream or a caller's reader, and only the file save passes CalledFromParent false.
 */
using WeltaRia.WebCommon;
using System.IO;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Like WELLERIABinarySerialization, but a tag is passed to every save and load, and a save can go
    /// straight to a file.
    /// </summary>
    public abstract class WELLERIABinarySerializationWithTag : IWTSBinarySerializationWithTag
    {
        #region Constructors

        protected WELLERIABinarySerializationWithTag()
        {
        }

        #endregion Constructors

        public virtual void GetBinarySerialization(IWTSBinarySerializationTag tag, string fileLocation)
        {
            // The writer opened on fileLocation is disposed by the using block once the subclass
            // has written; false marks it as created here.
            using (SerializationWriter writer = new SerializationWriter(fileLocation))
            {
                this.GetBinarySerialization(writer, false, tag);
            }
        }

        public virtual void GetBinarySerialization(SerializationWriter writer, IWTSBinarySerializationTag tag)
        {
            this.GetBinarySerialization(writer, true, tag);
        }

        public virtual void LoadBinarySerialization(Stream stream, IWTSBinarySerializationTag tag)
        {
            // Disposes the caller's stream after loading; true is passed because the using blocks
            // close the reader, not the subclass.
            using (stream)
            {
                using (SerializationReader reader = new SerializationReader(stream))
                {
                    this.LoadBinarySerialization(reader, true, tag);
                }
            }
        }

        public virtual void LoadBinarySerialization(SerializationReader reader, IWTSBinarySerializationTag tag)
        {
            this.LoadBinarySerialization(reader, true, tag);
        }

        #region Protected Methods
        protected abstract void GetBinarySerialization(SerializationWriter writer, bool CalledFromParent, IWTSBinarySerializationTag tag);

        protected abstract void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent, IWTSBinarySerializationTag tag);

        #endregion Protected Methods
    
    }
}
