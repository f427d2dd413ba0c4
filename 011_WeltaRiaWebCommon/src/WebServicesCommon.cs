/*
 * Provides binary serialization plumbing for web-service data classes, plus a named-flag store
 * built on it. The single-object, List<T> and ArrayList bases each pair a reader-less and
 * writer-less public overload with one that takes a shared reader or writer. Both lead to a
 * protected method with a CalledFromParent flag, so nested objects can read and write the parent's
 * stream without closing it. The list bases write a version, a count and each item, and rebuild
 * items through ChildObjectType. FENMEROBitContainerCollection maps names to bits in 32-bit
 * FENMEROBitContainer objects and serializes only the bits.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;


namespace WeltaRia.WebCommon
{
    /// <summary>
    /// whole collection of misc classes needed for serialization/deserialization and web services
    /// </summary>
    public class SessionToken
    {
        /// <summary>
        /// Stores the cookie string exactly as given, with no checks.
        /// </summary>
        public SessionToken(string cookie)
        {
            FENMEROSessionCookie = cookie;
        }

        public string FENMEROSessionCookie { get; set; }
    }

    /// <summary>
    /// Subclasses supply ChildObjectType and BinarySerializeVersion, and both must be the same on
    /// the writing and reading sides for a stream to load.
    /// </summary>
    abstract public class WELLERIAWebServicesCommonBinarySerializationList<T> : List<T>, IWTSWebServicesCommonBinarySerialization
        where T : IWTSWebServicesCommonBinarySerialization
    {
        /// <summary>
        /// Type instantiated for each item on load; it must implement
        /// IWTSWebServicesCommonBinarySerialization and be castable to T, or the casts in
        /// LoadBinarySerialization throw InvalidCastException.
        /// </summary>
        protected abstract System.Type ChildObjectType { get; }
        protected abstract Int16 BinarySerializeVersion { get; }

        #region constructor

        public WELLERIAWebServicesCommonBinarySerializationList()
            : base() { }

        public WELLERIAWebServicesCommonBinarySerializationList(int capacity)
            : base(capacity) { }

        public WELLERIAWebServicesCommonBinarySerializationList(IEnumerable<T> collection)
            : base(collection) { }

        #endregion constructor

        #region public implementation

        /// <summary>
        /// Starts a fresh writer and passes CalledFromParent false; the overload taking a writer is
        /// for a parent writing this list into its own stream and passes true.
        /// </summary>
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

        #endregion public implementation

        #region abstract protected implementations

        /// <summary>
        /// Example: three items under version 2 produce the optimized Int16 2, the optimized Int32
        /// 3, then the three items' bytes back to back, with no per-item length or type marker, so
        /// the reader depends on ChildObjectType to know what follows.
        /// </summary>
        protected virtual byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent )
        {
            writer.WriteOptimized( BinarySerializeVersion );
            writer.WriteOptimized( this.Count );
            foreach ( var item in this )
            {
                item.GetBinarySerialization( writer );
            }
            return SerializationWriter.ReturnData( writer, CalledFromParent );
        }

        /// <summary>
        /// Loaded items are appended to whatever the list already holds; nothing is cleared first.
        /// A version mismatch throws before any item is read.
        /// </summary>
        protected virtual void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 version = reader.ReadOptimizedInt16();
            if ( version != BinarySerializeVersion )
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int iCount = reader.ReadOptimizedInt32();
            for ( int i = 0; i < iCount; i++ )
            {
                // Passing true lets Activator use a non-public parameterless constructor, so item
                // types may hide their default constructor.
                IWTSWebServicesCommonBinarySerialization item = (IWTSWebServicesCommonBinarySerialization)Activator.CreateInstance(ChildObjectType, true);
                item.LoadBinarySerialization( reader);
                this.Add((T)item);

            }
            // Only a reader this call chain created itself is closed; a reader passed in by a
            // parent stays open so the parent can keep reading after this list.
            if (!CalledFromParent) reader.Close();
        }

        #endregion abstract protected implementations
    }

    /// <summary>
    /// Single-object base: subclasses implement only the protected pair and get the same four
    /// public entry points as the list bases.
    /// </summary>
    abstract public class WELLERIAWebServicesCommonBinarySerialization : IWTSWebServicesCommonBinarySerialization
    {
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

        protected abstract byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent);
        protected abstract void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent);
    }

    /// <summary>
    /// Untyped counterpart of the generic list base; the item type is checked while writing instead
    /// of by a generic constraint.
    /// </summary>
    abstract public class WELLERIAWebServicesCommonBinarySerializationArrayList : ArrayList,IWTSWebServicesCommonBinarySerialization
    {
        protected abstract System.Type ChildObjectType { get; }
        protected abstract Int16 BinarySerializeVersion { get; }
        
        #region constructor

        public WELLERIAWebServicesCommonBinarySerializationArrayList() : base() { }

        public WELLERIAWebServicesCommonBinarySerializationArrayList(int capacity) : base(capacity) { }

        public WELLERIAWebServicesCommonBinarySerializationArrayList(ICollection collection) : base(collection) { }

        #endregion constructor

        #region public implementation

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

        #endregion public implementation

        #region abstract protected implementations

        protected virtual byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(BinarySerializeVersion);
            writer.WriteOptimized(this.Count);
            foreach (object item in this)
            {
                if (item is IWTSWebServicesCommonBinarySerialization)
                {
                    ((IWTSWebServicesCommonBinarySerialization)item).GetBinarySerialization(writer);
                }
                else
                {
                    // The check runs item by item, so when it throws, the earlier items are
                    // already in the writer.
                    throw new Exception("objects in this collection must inherit from IWTSWebServicesCommonBinarySerialization");
                }
                
            }
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected virtual void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            Int16 version = reader.ReadOptimizedInt16();
            if (version != BinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage()); 

            int iCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < iCount; i++)
            {
                IWTSWebServicesCommonBinarySerialization item = (IWTSWebServicesCommonBinarySerialization)Activator.CreateInstance(ChildObjectType, true);
                item.LoadBinarySerialization(reader);
                // Items are stored as object; nothing checks them beyond the interface cast.
                this.Add(item);

            }
            if (!CalledFromParent) reader.Close();
        }

        #endregion abstract protected implementations
    }

    /// <summary>
    /// Holds named boolean flags in two modes. Built from a key list it is fixed: names go into
    /// containers of 32 in list order, and unknown names throw. Built without keys it is open:
    /// names are registered on first get or set, and new containers are added as earlier ones fill.
    /// </summary>
    public class FENMEROBitContainerCollection : WELLERIAWebServicesCommonBinarySerialization, System.Collections.IEnumerable
    {
        #region constructor
        
        public FENMEROBitContainerCollection(List<string> keys)
        {
            m_oFENMEROBitContainers = new List<FENMEROBitContainer>();
            if (keys != null)
            {
                // A non-null but empty list still selects fixed mode while creating no container,
                // so every later get or set throws.
                m_bKeySet =true;
                // GetRange copies the list, so chunking with RemoveRange never changes the
                // caller's list. Example: 70 keys give containers of 32, 32 and 6, in that order.
                List<string> keylist = keys.GetRange(0, keys.Count);
                while (keylist.Count > 0)
                {
                    if (keylist.Count >= 32)
                    {
                        List<string> newlist = keylist.GetRange(0, 32);
                        keylist.RemoveRange(0, 32);
                        AddNewContainer(newlist);
                    }
                    else
                    {
                        List<string> newlist = keylist.GetRange(0, keylist.Count);
                        keylist.Clear();
                        AddNewContainer(newlist);
                    }
                }
            }
            else
            {
                // Open mode starts with one empty container so the first name always has a place
                // to be registered.
                AddNewContainer();
            }
        }

        /// <summary>
        /// Call this if all you have are 0 or 1 only 
        /// </summary>
        public FENMEROBitContainerCollection() : this(null) { }
        #endregion constructor

        #region properties
        
        /// <summary>
        /// Reading an unknown name through this indexer in open mode registers it, so even a read
        /// can change the collection.
        /// </summary>
        public bool this[string Name]
        {
            get{ return GetValue(Name);}
            set { SetValue(Name, value); }
        }

        #endregion properties

        #region methods

        public void SetValue(string Name, bool value)
        {
            // Passing true lets GetContainer choose or add a container with room when the name is
            // new and the collection is in open mode.
            FENMEROBitContainer oExisting = GetContainer(Name,true);
            if ( oExisting !=null)
            {
                oExisting.SetValue(Name,value);
            }
            else
            {
                // Reached only in fixed mode, for a name that is not in the key list.
                throw new NullReferenceException("Unable to set (" + Name +") because the name is not present in the collection");
            }
        }

        /// <summary>The form a collection initializer calls: { "Name", value }.</summary>
        public void Add(string Name, bool value) { SetValue(Name, value); }

        /// <summary>
        /// Enumerates containers, not names; the interface lets the type be used with
        /// collection-initializer syntax through Add.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() { return m_oFENMEROBitContainers.GetEnumerator(); }

        public bool GetValue(string Name)
        {
            // Passing false means GetContainer never chooses or creates a container for an unknown
            // name, so open-mode registration is handled below.
            FENMEROBitContainer oExisting = GetContainer(Name,false);
            if (oExisting!=null)
                return oExisting.GetValue(Name);

            // never existed before, so if keys are not set, return false, otherwise, 
            // you aren't looking for a bit that exists
            if ( m_bKeySet == false)
            {
                // Unlike SetValue, which only looks at the last container, this takes the first
                // container with a free slot. That container's GetValue then registers the name
                // and returns its bit, which is false unless a loaded vector already set that
                // position.
                foreach (FENMEROBitContainer conto in m_oFENMEROBitContainers)
                {
                    if (conto.MaskCount < conto.MaxMasks)
                        return conto.GetValue(Name);
                }
                return AddNewContainer().GetValue(Name);
            }
            else
            {
                throw new Exception("ERROR - unable to locate key (" + Name + ") in bit collection!");
            }
        }

        private FENMEROBitContainer AddNewContainer()
        {
            m_oFENMEROBitContainers.Add(new FENMEROBitContainer());
            return m_oFENMEROBitContainers[m_oFENMEROBitContainers.Count - 1];
        }

        private FENMEROBitContainer AddNewContainer(List<string> keys)
        {
            m_oFENMEROBitContainers.Add(new FENMEROBitContainer(keys));
            return m_oFENMEROBitContainers[m_oFENMEROBitContainers.Count - 1];
        }

        /// <summary>
        /// Searches containers in order and returns the first that has the name, so a name repeated
        /// across chunks resolves to its first occurrence. Returns null for an absent name unless a
        /// new open-mode name is being set.
        /// </summary>
        private FENMEROBitContainer GetContainer(string Name, bool SettingValue)
        {
            FENMEROBitContainer ExistingContainer = null;
            foreach (FENMEROBitContainer conto in m_oFENMEROBitContainers)
            {
                if (conto.ContainsKey(Name))
                {
                    ExistingContainer = conto;
                    break;
                }
            }

            // if no key sent, and setting a value, go look for next available container
            // if after going through existing containers, add a new container
          
            if ((ExistingContainer==null) && (m_bKeySet == false) && SettingValue)
            {
                 if (m_oFENMEROBitContainers.Count == 0)
                {
                    ExistingContainer= AddNewContainer();
                }
                else
                {
                    // see if current has room to add new key
                    FENMEROBitContainer oCurrentContainer = m_oFENMEROBitContainers[m_oFENMEROBitContainers.Count-1];
                    // A container holds at most MaxMasks (32) names, so the 33rd new name in open
                    // mode starts a new container.
                    if (oCurrentContainer.MaskCount == oCurrentContainer.MaxMasks)
                    {
                         ExistingContainer =    AddNewContainer();
                    }
                    else
                    {
                        ExistingContainer = oCurrentContainer;
                    }
                }
            }
            return ExistingContainer;
        }

        #endregion methods

        #region serialization
        /// <summary>
        /// Writes the version, the container count and each container's 32 bits. Names are not
        /// written, so the reading side must already hold the same keys in the same order for bits
        /// to map back to the right names. The last container uses the optimized vector form, and
        /// the loader reads the last one the same way.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //write the serialization version
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(m_oFENMEROBitContainers.Count);

            for (int i = 0; i < m_oFENMEROBitContainers.Count; i++)
            {
                FENMEROBitContainer item = m_oFENMEROBitContainers[i];
                if ( i == m_oFENMEROBitContainers.Count-1)
                    item.GetBinarySerialization(writer, true, true);
                else
                    item.GetBinarySerialization(writer);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Existing containers are reused by position, keeping their key maps and only replacing
        /// bits; extra containers are created with no names. If the stream has fewer containers
        /// than the collection, the remaining ones keep their current bits.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            //check the version
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int iCount = reader.ReadOptimizedInt32();

            for (int i = 0; i < iCount; i++)
            {
                bool bNewContainer = false; 
                FENMEROBitContainer item = null;
                if (m_oFENMEROBitContainers.Count > i) //meaning the container already exists
                    item = m_oFENMEROBitContainers[i];
                else
                {
                    bNewContainer = true;
                    item = new FENMEROBitContainer();
                }
                if (i == iCount - 1)
                    item.LoadBinarySerialization(reader, true, true);
                else
                    item.LoadBinarySerialization(reader);

                if (bNewContainer)
                    m_oFENMEROBitContainers.Add(item);
                
            }
            if (!CalledFromParent) reader.Close();
        }
        #endregion serialization

        #region class vars
        private const Int16 m_iBinarySerializeVersion = 1;

        private List<FENMEROBitContainer> m_oFENMEROBitContainers;
        private bool m_bKeySet = false;
        #endregion class vars
    }


    /// <summary>
    /// Maps up to 32 names to single-bit masks within one BitVector32. A non-empty name list at
    /// construction fixes the set of names; otherwise names are added when first used.
    /// </summary>
    internal class FENMEROBitContainer : WELLERIAWebServicesCommonBinarySerialization
    {
        #region constructor
        public FENMEROBitContainer(List<string> KeyNames)
        {
            m_iLastMask = 0;
            // Capacity matches the 32-mask limit enforced by CreateVector.
            m_oKeys = new Dictionary<string, int>(m_iMaxMasks);
            m_oVector = new BitVector32();

            if ( KeyNames !=null )
            {
                if (KeyNames.Count > 0)
                {
                    foreach (string key in KeyNames)
                    {
                        // Masks follow list order: the first name gets 1, the second 2, the third
                        // 4, and so on. A duplicate name makes Dictionary.Add throw.
                        m_oKeys.Add(key, CreateVector( key ));
                    }
                    m_bKeysSet = true;
                }
            }
        }

        public FENMEROBitContainer() : this(new List<string>())
        {
        }

        #endregion constructor
        #region methods

        public void SetValue(string Name, bool value)
        {

            // In open mode an unknown name is registered with the next mask and then set; once 32
            // names exist, CreateVector throws.
            if (!m_oKeys.ContainsKey(Name) && !m_bKeysSet)
            {
                m_oKeys.Add(Name, CreateVector(Name));
                m_oVector[m_oKeys[Name]] = value;
                return;
            }
            if (m_oKeys.ContainsKey(Name))
            {
                m_oVector[m_oKeys[Name]] = value;
            }
            else
            {
                throw new Exception("ERROR - keys are set, but invalid key " + Name + " has been used - it is not in the key list!");
            }
        }

        public bool GetValue(string Name)
        {
            // if key does not exist, and keys are not set, then return the current value, which will be false by default unless its been set
            if (!m_oKeys.ContainsKey(Name) && !m_bKeysSet)
            {
                // Registering on read means a later SetValue for this name reuses the same bit.
                m_oKeys.Add(Name, CreateVector(Name));
                return m_oVector[m_oKeys[Name]];
            }
            if (m_oKeys.ContainsKey(Name))
            {
                return m_oVector[m_oKeys[Name]];
            }
            else
            {
                throw new Exception("ERROR - keys are set, but invalid key " + Name + " has been used - it is not in the key list!");
            }
        }

        public bool ContainsKey(string Name)
        {
            return m_oKeys.ContainsKey(Name);
        }

        #endregion methods

        #region properties
        /// <summary>
        /// The collection compares MaskCount with this to decide when a container is full.
        /// </summary>
        public int MaxMasks { get { return m_iMaxMasks; } }

        public int MaskCount { get { return m_oKeys.Count; } }
        /// <summary>
        /// BitVector32 is a struct, so callers receive a copy; changing it does not alter this
        /// container.
        /// </summary>
        public BitVector32 Vector { get { return m_oVector; } }

        #endregion properties

        #region private methods

        /// <summary>
        /// CreateMask() gives 1 and each CreateMask(previous) doubles it, so the 32nd name gets the
        /// top bit. The count check runs before a mask is made, so a 33rd name throws without
        /// consuming a mask.
        /// </summary>
        private int CreateVector(string Name)
        {
            if (m_oKeys.Count >= m_iMaxMasks)
                throw new Exception("Max vector count has been exceeded");

            if (!m_bFirstAdded)
            {
                m_iLastMask = BitVector32.CreateMask();
                m_bFirstAdded = true;
            }
            else
            {
                m_iLastMask = BitVector32.CreateMask(m_iLastMask);
            }
            return m_iLastMask;
        }

        #endregion private methods

        #region abstract protected methods

        /// <summary>
        /// The Optimize flag chooses between the two vector encodings; the reading side must pass
        /// the same flag for this container, or the rest of the stream is read out of step.
        /// </summary>
        public byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent, bool Optimize)
        {
            if (Optimize)
                writer.WriteOptimized(m_oVector);
            else
                writer.Write(m_oVector);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// The protected override always uses the plain encoding; only the collection asks for the
        /// optimized one, for its last container.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            return GetBinarySerialization(writer, CalledFromParent, false);
        }

        public void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent, bool Optimize)
        {
            if (Optimize)
                m_oVector = reader.ReadOptimizedBitVector32();
            else
                m_oVector = reader.ReadBitVector32();

             // As in the other loaders, only a reader opened by this call chain (CalledFromParent
             // false) is closed.
             if(!CalledFromParent) reader.Close();
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            LoadBinarySerialization(reader, CalledFromParent, false);
        }

        #endregion abstract protected methods
        #region class vars
        /// <summary>
        /// 32 equals the bit width of BitVector32.
        /// </summary>
        private const Int16 m_iMaxMasks = 32;
        private Dictionary<string, int> m_oKeys;
        private BitVector32 m_oVector;
        /// <summary>
        /// Tracks whether CreateVector has issued the first mask, since m_iLastMask starts at 0.
        /// </summary>
        private bool m_bFirstAdded=false;
        private int m_iLastMask;
        /// <summary>
        /// Set only when the constructor received a non-empty name list; it makes SetValue and
        /// GetValue throw on unknown names instead of registering them.
        /// </summary>
        private bool m_bKeysSet = false;
        #endregion class vars
    }
}
