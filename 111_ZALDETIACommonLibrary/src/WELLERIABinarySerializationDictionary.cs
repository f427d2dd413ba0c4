using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{   
    /// <summary>
    /// The dictionary is written as a version, then a count, then each value. Keys are not written;
    /// each one is rebuilt from the value's Key when loaded.
    /// </summary>
    public abstract class WELLERIABinarySerializationDictionary<T1, T2>
        : Dictionary<T1,T2>, IWTSBinarySerialization
        where T2 : IWTSBinarySerializationWithKey
    {
        #region Constructors

        protected WELLERIABinarySerializationDictionary()
            : base()
        {
        }

        protected WELLERIABinarySerializationDictionary(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// This constructor copies all the data in the supplied
        /// dictionary.
        /// </summary>
        /// <param name="data">The dictionary tpo be copied</param>
        protected WELLERIABinarySerializationDictionary(Dictionary<T1,T2> data)
            : base(data)
        {
        }

        #endregion Constructors
        #region Properties

        /// <summary>
        /// This value is written before the entries, and loading throws unless the stored value
        /// equals it. Change it whenever the entry layout changes.
        /// </summary>
        protected abstract short BinarySerializeVersion { get; }

        /// <summary>
        /// This type must have a public parameterless constructor, implement
        /// IWTSBinarySerializationWithKey, and be assignable to T2.
        /// </summary>
        protected abstract Type ChildObjectType { get; }

        #endregion Properties

        public virtual byte[] GetBinarySerialization()
        {
            return GetBinarySerialization(new SerializationWriter(), false);
        }

        public virtual byte[] GetBinarySerialization(SerializationWriter writer)
        {
            return GetBinarySerialization(writer, true);
        }

        public virtual void LoadBinarySerialization(byte[] data)
        {
            LoadBinarySerialization(new SerializationReader(data), false);
        }

        public virtual void LoadBinarySerialization(SerializationReader reader)
        {
            LoadBinarySerialization(reader, true);
        }

        #region Protected Methods
        protected virtual byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //Write out the version
            writer.WriteOptimized(BinarySerializeVersion);

            //Write out the number of children to follow
            writer.WriteOptimized(this.Count);

            //Now write our children
            foreach (KeyValuePair<T1, T2> kvp in this)
            {
                kvp.Value.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Entries are added to the existing contents. If a loaded key is already present, Add
        /// throws.
        /// </summary>
        protected virtual void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            //Check to see if what we are about to read is for this version

            if (reader.ReadOptimizedInt16() != BinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            int count = reader.ReadOptimizedInt32();
            for (int i = 0; i < count; i++)
            {
                // The value's Key must be castable to T1, or the cast on the next line throws.
                IWTSBinarySerializationWithKey child = (IWTSBinarySerializationWithKey)Activator.CreateInstance(this.ChildObjectType);
                child.LoadBinarySerialization(reader);
                base.Add((T1)child.Key,(T2)child);
            }

            //close the reader if we are not going to let a caller do it.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        #endregion Protected Methods
    }
}
