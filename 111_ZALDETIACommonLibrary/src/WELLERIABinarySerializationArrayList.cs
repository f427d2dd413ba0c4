using System;
using System.Collections;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Untyped list whose items must all implement IWTSBinarySerialization. It is written as a
    /// version, then a count, then each item.
    /// </summary>
    public abstract class WELLERIABinarySerializationArrayList : ArrayList, IWTSBinarySerialization
    {
        #region Constructors

        /// <summary>
        /// Initializes a new instance of the System.Collections.ArrayList class that is empty and 
        /// has the default initial capacity.
        /// </summary>
        public WELLERIABinarySerializationArrayList()
            : base()
        {
        }

        /// <summary>
        /// Initializes a new instance of the System.Collections.ArrayList class that is empty 
        /// and has the specified initial capacity.
        /// </summary>
        /// <param name="capacity">
        /// The number of elements that the new list can initially store.
        /// </param>
        public WELLERIABinarySerializationArrayList(int capacity)
            : base(capacity)
        {
        }

        /// <summary>
        /// Initializes a new instance of the System.Collections.ArrayList class that contains 
        /// elements copied from the specified collection and has the same initial capacity
        /// as the number of elements copied.
        /// </summary>
        /// <param name="collection">
        /// The System.Collections.ICollection whose elements are copied to the new list.
        /// </param>
        public WELLERIABinarySerializationArrayList(ICollection collection)
            : base(collection)
        {
        }

        #endregion Constructors

        #region Abstract Properties

        /// <summary>
        /// Loading throws unless the stored version equals this value.
        /// </summary>
        protected abstract short BinarySerializeVersion { get; }

        /// <summary>
        /// Each loaded item is created from this type, which must have a public parameterless
        /// constructor and implement IWTSBinarySerialization.
        /// </summary>
        protected abstract Type ChildObjectType { get;}

        #endregion Abstract Properties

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
            foreach (object entry in this)
            {
                // Items are checked one by one at write time, so a bad item throws after earlier
                // items have been written, leaving the writer holding partial data.
                if (entry is IWTSBinarySerialization)
                {
                    (entry as IWTSBinarySerialization).GetBinarySerialization(writer);
                }
                else
                {
                    throw new Exception("objects in this collection must inherit from IWTSBinarySerialization");
                }
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loaded items are added after any existing contents; the list is not cleared first.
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
                IWTSBinarySerialization child = (IWTSBinarySerialization)Activator.CreateInstance(this.ChildObjectType);
                child.LoadBinarySerialization(reader);
                base.Add(child);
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
