/*
 * Generic list base that saves its items as one versioned block: an optimized short version, the
 * item count, then each item's own serialization in the same writer. Loading checks the version,
 * builds each item from ChildObjectType and lets it read itself from the shared reader, appending
 * to whatever the list already holds. The reader is closed only when this list created it from a
 * byte array.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public abstract class WELLERIABinarySerializationList<T>
        : List<T>, IWTSBinarySerialization
        where T: IWTSBinarySerialization
    {
        #region Constructors

        protected WELLERIABinarySerializationList()
            : base()
        {
        }

        protected WELLERIABinarySerializationList(int capacity)
            : base(capacity)
        {
        }

        protected WELLERIABinarySerializationList(IEnumerable<T> list)
            : base(list)
        {
        }

        #endregion Constructors

        #region Properties

        protected abstract short BinarySerializeVersion { get; }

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
            foreach (T entry in this)
            {
                entry.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// A version mismatch throws before any item is read, so the list is unchanged; bytes
        /// written under any other BinarySerializeVersion cannot be loaded.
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
                // ChildObjectType needs a public parameterless constructor and must be assignable
                // to T, or CreateInstance or the cast below throws mid-load, leaving the earlier
                // items added.
                IWTSBinarySerialization child = (IWTSBinarySerialization)Activator.CreateInstance(this.ChildObjectType);
                child.LoadBinarySerialization(reader);
                base.Add((T)child);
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
