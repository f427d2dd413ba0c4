/*
 * Defines client and client-grouping records and typed lists of them, and lets each round-trip
 * through two formats: XML written with XmlWriter and read back node by node from XmlNode, and a
 * compact binary form written with SerializationWriter and read with SerializationReader. Each
 * binary loader here first reads a short version and throws unless it equals 1, then reads fields
 * in exactly the order the matching writer emitted them. Lists write a wrapper element and pass
 * each item to that item's own serializer. ClientGroupingList also indexes IDs in hash sets as
 * items are added, so its Contains avoids a scan. ClientGroupingForAdminList can build a copy
 * ordered so each group comes after its child groups.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Typed list of Clients that overrides the version and element type the base list exposes, and
    /// adds name sorting and a linear lookup by ID or integration IDs.
    /// </summary>
    public class ClientsList : WELLERIABinarySerializationList<Clients>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ClientsList()
        {
        }

        public ClientsList(int capacity) : base(capacity)
        {
        }

        public ClientsList(IEnumerable<Clients> list) : base(list)
        {
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof (Clients); }
        }

        public void SortByName()
        {
            // Sorts in place by ClientName using string.CompareTo, which compares by the current
            // culture; a null ClientName on item1 throws, while a null on item2 sorts before any
            // name.
            Sort(
                   delegate(Clients item1, Clients item2)
                   {
                       return item1.ClientName.CompareTo(item2.ClientName);
                   }
                   );
        }

        public bool Contains(Guid ID, string IntegrationID, string IntegrationID2)
        {
            // Linear scan that stops at the first client whose IsClient reports a match; an empty
            // list returns false. The cost grows with list length, unlike
            // ClientGroupingList.Contains, which uses hash sets.
            bool bExists = false;
            foreach (Clients obj in this)
            {
                bExists = obj.IsClient(ID, IntegrationID, IntegrationID2);
                if (bExists)
                    break;
            }
            return bExists;
        }
    }

    /// <summary>
    /// Lightweight grouping record holding an ID, a backend name and optional type and integration
    /// IDs, with no hierarchy or membership data (ClientGroupingForAdmin carries those).
    /// </summary>
    public class ClientGrouping : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        public Guid ClientGroupingID { get; set; }
        public string GroupBackendName { get; set; }
        public string GroupType { get; set; }
        public string IntegrationID { get; set; }
        public string IntegrationID2 { get; set; }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            // ClientGroupingID and GroupBackendName are always emitted. The three optional strings
            // below are skipped when null, so after LoadSerialization they stay null. An empty
            // string is still written and reads back as empty.
            writer.WriteStartElement("ClientGrouping");
            writer.WriteElementString("ClientGroupingID", ClientGroupingID.ToString());
            writer.WriteElementString("GroupBackendName", GroupBackendName);
            //Lets try and save space because this can be sent a lot and we want to save bandwidth

            if (GroupType != null)
                writer.WriteElementString("GroupType", GroupType);
            if (IntegrationID != null)
                writer.WriteElementString("IntegrationID", IntegrationID);
            if (IntegrationID2 != null)
                writer.WriteElementString("IntegrationID2", IntegrationID2);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode groupNode)
        {
            // Matches child elements by name in any order. Unknown names are ignored, and absent
            // ones leave the property unchanged.
            foreach (XmlNode node in groupNode.ChildNodes)
                switch (node.Name)
                {
                    case "ClientGroupingID":
                        // A malformed Guid text makes this constructor throw FormatException,
                        // which aborts the rest of the load.
                        ClientGroupingID = new Guid(node.InnerText);
                        break;
                    case "GroupBackendName":
                        GroupBackendName = node.InnerText;
                        break;
                    case "GroupType":
                        GroupType = node.InnerText;
                        break;
                    case "IntegrationID":
                        IntegrationID = node.InnerText;
                        break;
                    case "IntegrationID2":
                        IntegrationID2 = node.InnerText;
                        break;
                }
        }
        #endregion

        #region ** compression
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Field order is the wire format. LoadBinarySerialization must read the same sequence
            // with matching pairs: Write with ReadString and WriteOptimized with
            // ReadOptimizedString. A stream written with a different version constant is rejected
            // by the loader.
            writer.WriteOptimized(m_iBinarySerializeVersion); // ** version
            writer.Write(ClientGroupingID); //ClientGroupingID As System.Guid
            writer.Write(GroupBackendName);  //GroupBackendName As String
            writer.WriteOptimized(GroupType); //GroupType As String
            writer.WriteOptimized(IntegrationID); //IntegrationID As String
            writer.WriteOptimized(IntegrationID2); //IntegrationID2 As String

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            long iStreamVersion = reader.ReadOptimizedInt16();
            if (iStreamVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ClientGroupingID = reader.ReadGuid(); //ClientGroupingID As System.Guid
            GroupBackendName = reader.ReadString();  //GroupBackendName As String
            GroupType = reader.ReadOptimizedString(); //GroupType As String
            IntegrationID = reader.ReadOptimizedString(); //IntegrationID As String
            IntegrationID2 = reader.ReadOptimizedString(); //IntegrationID2 As String

            // The reader is closed only for a top-level load. When a parent list reads several
            // objects from one stream, closing here would end the stream for the remaining items.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// List of ClientGrouping that keeps two hash indexes, one by Guid and one by joined
    /// integration-ID pair, so Contains runs without scanning the items.
    /// </summary>
    public class ClientGroupingList : WELLERIABinarySerializationList<ClientGrouping>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ClientGroupingList()
        {
        }

        public ClientGroupingList(int capacity) : base(capacity)
        {
        }

        public ClientGroupingList(IEnumerable<ClientGrouping> list) : base(list)
        {
        }

        public new void Add(ClientGrouping item)
        {
            // This hides the base Add with new, so only calls through a ClientGroupingList
            // reference update the indexes; both loaders below make such calls. Items passed to
            // the IEnumerable constructor, or added through a base-typed reference, are stored but
            // not indexed. A null item is still appended. The sets are created on the first
            // non-null item. The key joins both IDs with " - ", so ("A17", null) gives "A17 - ".
            // Items with an empty IntegrationID get no integration key.
            base.Add(item);
            if (item != null)
            {
                if (HashedIDList == null)
                    HashedIDList = new HashSet<Guid>();
                if (HashedIntegrationIDList == null)
                    HashedIntegrationIDList = new HashSet<string>();
                HashedIDList.Add(item.ClientGroupingID);
                if (!string.IsNullOrEmpty(item.IntegrationID))
                    HashedIntegrationIDList.Add(item.IntegrationID + " - " + item.IntegrationID2);
            }
        }

        public bool Contains(Guid ClientGroupingID, string IntegrationID, string IntegrationID2)
        {
            // Returns true when the Guid is indexed. Failing that, if IntegrationID is non-empty,
            // it returns true when the same joined key exists. Null and empty IntegrationID2 both
            // join as an empty tail, so ("A17", null) and ("A17", "") find the same stored item.
            // Before any non-null Add, both sets are null and the result is false.
            bool bExists = HashedIDList != null && HashedIDList.Contains(ClientGroupingID);
            if (!bExists && HashedIntegrationIDList != null && !string.IsNullOrEmpty(IntegrationID))
                bExists = HashedIntegrationIDList.Contains(IntegrationID + " - " + IntegrationID2);
            return bExists;
        }

        /// <summary>
        /// Holds the joined "IntegrationID - IntegrationID2" keys of added items; it stays null
        /// until the first non-null Add.
        /// </summary>
        public HashSet<string> HashedIntegrationIDList { get; private set; }

        /// <summary>
        /// Holds the ClientGroupingIDs of added items; repeated IDs collapse into one entry. It
        /// stays null until the first non-null Add.
        /// </summary>
        public HashSet<Guid> HashedIDList { get; private set; }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            // An empty list writes nothing at all, not even the wrapper, so readers must cope with
            // the element being absent; LoadSerialization accepts null for that case.
            if (Count == 0)
                return;
            writer.WriteStartElement("ClientGroupings");
            foreach (ClientGrouping item in this)
                item.GetSerialization(writer);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode groupingsNode)
        {
            if (groupingsNode == null)
                return;
            // Treats every child node as a ClientGrouping and appends it through the indexing Add,
            // so a freshly loaded list answers Contains at once.
            foreach (XmlNode node in groupingsNode.ChildNodes)
            {
                var grouping = new ClientGrouping();
                grouping.LoadSerialization(node);
                Add(grouping);
            }
        }
        #endregion

        #region ** compression
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof (ClientGrouping); }
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // Reads the version, then an optimized Int32 count, then that many groupings from the
            // same reader, each appended through the indexing Add. A count of 0 leaves the list
            // empty with null indexes.
            long iStreamVersion = reader.ReadOptimizedInt16();
            if (iStreamVersion != BinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int iCount = reader.ReadOptimizedInt32();
            for (int i = 0; i < iCount; i++)
            {
                var grouping = new ClientGrouping();
                grouping.LoadBinarySerialization(reader); //subobject, don't pass in CalledFromParent
                Add(grouping);
            }

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// Full grouping record used for administration. It adds hierarchy placement, flags, the IDs of
    /// member clients and child groupings, an optional version and a client lookup.
    /// ClientInformations is written by neither serializer, so it is lost on any round trip.
    /// </summary>
    [Serializable]
    public class ClientGroupingForAdmin : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;

        public ClientGroupingForAdmin()
        {
            // Both ID sets are created here because the loaders and HaveSameAssociatedRecords use
            // them directly and never assign them. ClientInformations stays null.
            ClientIDs = new HashSet<Guid>();
            ChildGroupingIDs = new HashSet<Guid>();
        }

        public Guid ClientGroupingID { get; set; }
        public string GroupBackendName { get; set; }
        public string GroupType { get; set; }
        public string IntegrationID { get; set; }
        public string IntegrationID2 { get; set; }
        public int HierarchyID { get; set; }
        public byte HierarchyLevel { get; set; }
        public bool Deleted { get; set; }
        public bool ExcludeFromVendorExport { get; set; }
        public HashSet<Guid> ClientIDs { get; set; }
        public HashSet<Guid> ChildGroupingIDs { get; set; }
        public int GroupHierarchyID { get; set; }
        /// <summary>
        /// Optional. Null is encoded as an absent XML element or as a false presence flag in the
        /// binary form.
        /// </summary>
        public ClientGroupingVersion Version { get; set; }
        public bool SelectedForExport { get; set; }
        public int PKClientGroupID { get; set; }
        public Dictionary<Guid, Clients> ClientInformations { get; set; }


        /// <summary>
        /// This function will return if the group guids passed into it are equal, this accounts for integration ID's
        /// </summary>
        /// <param name="groupID">The primary group ID</param>
        /// <param name="integrationID">The first integration ID</param>
        /// <param name="integrationID2">The second integration id</param>
        /// <param name="groupID_2">The group ID you wish to test against</param>
        /// <param name="integrationID_2">The integration of the obj you wish to test against</param>
        /// <param name="integrationID2_2">The integration id 2 of the obj you wish to test against</param>
        /// <returns>If the two groups are equal</returns>
        public static bool ClientGroupsAreEqual(Guid groupID, string integrationID, string integrationID2, Guid groupID_2, string integrationID_2, string integrationID2_2)
        {
            // Matching Guids decide at once. Otherwise the second set drives the check. An empty
            // integrationID_2 gives false. A non-empty integrationID2_2 requires both IDs to match
            // exactly. An empty integrationID2_2 compares IntegrationID alone, but only when the
            // first set's integrationID2 is also empty. First ("A","X") against second ("A", null)
            // gives false, first ("A", null) against ("A","X") gives false, and first ("A", null)
            // against ("A", "") gives true.
            bool bEqual = false;
            if (groupID == groupID_2)
                bEqual = true;
            else if (!string.IsNullOrEmpty(integrationID_2))
            {
                if (!string.IsNullOrEmpty(integrationID2_2))
                    bEqual = integrationID_2 == integrationID && integrationID2_2 == integrationID2;
                else if (string.IsNullOrEmpty(integrationID2))
                    bEqual = integrationID_2 == integrationID;
            }
            return bEqual;
        }

        /// <summary>
        /// This function will return if the two ClientGroupingForAdmin passed into it are equal, based on the various associated records they have
        /// </summary>
        /// <param name="A">The first ClientGroupingForAdmin</param>
        /// <param name="B">The second ClientGroupingForAdmin</param>
        /// <returns>If the two client groupings are equal</returns>
        public static bool HaveSameAssociatedRecords(ClientGroupingForAdmin A, ClientGroupingForAdmin B)
        {
            // Set equality on both ID sets: counts must match and every ID in A must be found in
            // B. A HashSet holds no duplicates, so equal size plus containment means the same
            // members. The groupings' own IDs and fields are not compared. A null argument or null
            // set throws.
            bool bEqual = A.ClientIDs.Count == B.ClientIDs.Count
                            && A.ChildGroupingIDs.Count == B.ChildGroupingIDs.Count;
            if (bEqual)
            {
                foreach (Guid ClientID in A.ClientIDs)
                    if (!B.ClientIDs.Contains(ClientID))
                    {
                        bEqual = false;
                        break;
                    }
            }
            if (bEqual)
            {
                foreach (Guid ChildGroupingID in A.ChildGroupingIDs)
                    if (!B.ChildGroupingIDs.Contains(ChildGroupingID))
                    {
                        bEqual = false;
                        break;
                    }
            }
            return bEqual;
        }

        #region Equals Operators
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            if (ReferenceEquals(this, obj))
                return true;

            // Only objects whose runtime type is exactly one of these two classes can compare
            // equal; subclasses fall through to false. This instance is passed as the first set to
            // ClientGroupsAreEqual, so the other object's integration IDs drive the match.
            if (obj.GetType() == typeof(ClientGroupingForAdmin))
                return Equals(obj as ClientGroupingForAdmin);
            else if (obj.GetType() == typeof(ClientGrouping))
                return Equals(obj as ClientGrouping);
            return false;
        }

        private bool Equals(ClientGroupingForAdmin obj)
        {
            return ClientGroupsAreEqual(ClientGroupingID, IntegrationID, IntegrationID2, obj.ClientGroupingID, obj.IntegrationID, obj.IntegrationID2);
        }

        private bool Equals(ClientGrouping obj)
        {
            return ClientGroupsAreEqual(ClientGroupingID, IntegrationID, IntegrationID2, obj.ClientGroupingID, obj.IntegrationID, obj.IntegrationID2);
        }
        #endregion

        public bool IsClientGrouping(Guid ID, string IntegrationID, string IntegrationID2)
        {
            bool bFound = false;
            // Applies the ClientGroupsAreEqual rule with this instance as the first set and the
            // parameters as the second. The parameters shadow the properties, which is why stored
            // values are read through this.
            if (ClientGroupingID == ID)
                bFound = true;
            else
            {
                if (!string.IsNullOrEmpty(IntegrationID))
                {
                    if (!string.IsNullOrEmpty(IntegrationID2))
                        bFound = this.IntegrationID == IntegrationID && this.IntegrationID2 == IntegrationID2;
                    else if (string.IsNullOrEmpty(this.IntegrationID2))
                        bFound = this.IntegrationID == IntegrationID;
                }
            }
            return bFound;
        }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            // Default values are skipped to keep the output small: zero numbers, false flags and
            // null strings are omitted, and loading then leaves the constructor defaults in place.
            // Flags are written with bool.ToString, which gives "True", and bool.Parse reads that
            // back. Version nests its own element named "Version", which LoadSerialization matches
            // by that name.
            writer.WriteStartElement("ClientGrouping");
            writer.WriteElementString("ClientGroupingID", ClientGroupingID.ToString());
            writer.WriteElementString("GroupBackendName", GroupBackendName);

            if (GroupType != null)
                writer.WriteElementString("GroupType", GroupType);
            if (IntegrationID != null)
                writer.WriteElementString("IntegrationID", IntegrationID);
            if (IntegrationID2 != null)
                writer.WriteElementString("IntegrationID2", IntegrationID2);
            if (HierarchyID != 0)
                writer.WriteElementString("HierarchyID", HierarchyID.ToString());
            if (HierarchyLevel != 0)
                writer.WriteElementString("HierarchyLevel", HierarchyLevel.ToString());
            if (Deleted)
                writer.WriteElementString("Deleted", Deleted.ToString());
            if (ExcludeFromVendorExport)
                writer.WriteElementString("ExcludeFromVendorExport", ExcludeFromVendorExport.ToString());
            if (GroupHierarchyID != 0)
                writer.WriteElementString("GroupHierarchyID", GroupHierarchyID.ToString());
            if (SelectedForExport)
                writer.WriteElementString("SelectedForExport", SelectedForExport.ToString());
            if (PKClientGroupID != 0)
                writer.WriteElementString("PKClientGroupID", PKClientGroupID.ToString());
            if (Version != null)
                Version.GetSerialization(writer);
            BaseSerializationHelper.GetSerialization(ClientIDs, writer, "ClientIDs", false);
            BaseSerializationHelper.GetSerialization(ChildGroupingIDs, writer, "ChildGroupingIDs", false);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode groupNode)
        {
            // Numeric fields use Parse, so non-numeric or out-of-range text throws; for example,
            // "300" overflows the byte HierarchyLevel. Unknown elements are ignored.
            foreach (XmlNode node in groupNode.ChildNodes)
                switch (node.Name)
                {
                    case "ClientGroupingID":
                        ClientGroupingID = new Guid(node.InnerText);
                        break;
                    case "GroupBackendName":
                        GroupBackendName = node.InnerText;
                        break;
                    case "GroupType":
                        GroupType = node.InnerText;
                        break;
                    case "IntegrationID":
                        IntegrationID = node.InnerText;
                        break;
                    case "IntegrationID2":
                        IntegrationID2 = node.InnerText;
                        break;
                    case "HierarchyID":
                        HierarchyID = int.Parse(node.InnerText);
                        break;
                    case "HierarchyLevel":
                        HierarchyLevel = byte.Parse(node.InnerText);
                        break;
                    case "Deleted":
                        Deleted = bool.Parse(node.InnerText);
                        break;
                    case "ExcludeFromVendorExport":
                        ExcludeFromVendorExport = bool.Parse(node.InnerText);
                        break;
                    case "SelectedForExport":
                        SelectedForExport = bool.Parse(node.InnerText);
                        break;
                    case "ClientIDs":
                        BaseSerializationHelper.LoadSerialization(node, ClientIDs);
                        break;
                    case "ChildGroupingIDs":
                        BaseSerializationHelper.LoadSerialization(node, ChildGroupingIDs);
                        break;
                    case "GroupHierarchyID":
                        GroupHierarchyID = int.Parse(node.InnerText);
                        break;
                    case "PKClientGroupID":
                        PKClientGroupID = int.Parse(node.InnerText);
                        break;
                    case "Version":
                        var version = new ClientGroupingVersion();
                        version.LoadSerialization(node);
                        Version = version;
                        break;
                }
        }
        #endregion

        #region ** compression
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The wire order is: version, Guid, name, three optimized strings, optimized
            // HierarchyID, level byte, three flags, optimized GroupHierarchyID and
            // PKClientGroupID, a presence flag with the Version payload only when true, then both
            // ID sets. The loader mirrors this sequence exactly.
            writer.WriteOptimized(m_iBinarySerializeVersion); // ** version
            writer.Write(ClientGroupingID); //ClientGroupingID As System.Guid
            writer.Write(GroupBackendName);  //GroupBackendName As String
            writer.WriteOptimized(GroupType); //GroupType As String
            writer.WriteOptimized(IntegrationID); //IntegrationID As String
            writer.WriteOptimized(IntegrationID2); //IntegrationID2 As String
            writer.WriteOptimized(HierarchyID); //HierarchyID as int
            writer.Write(HierarchyLevel); //HierarchyLevel As Byte
            writer.Write(Deleted); //Deleted As Boolean
            writer.Write(ExcludeFromVendorExport); //ExcludeFromVendorExport As Boolean
            writer.Write(SelectedForExport); //SelectedForExport As Boolean
            writer.WriteOptimized(GroupHierarchyID); //GroupHierarchyID As Integer
            writer.WriteOptimized(PKClientGroupID);
            if (Version != null)
            {
                // The presence flag tells the loader whether a Version payload follows. Without
                // it, a null Version could not be told apart from the bytes of the next field.
                writer.Write(true);
                Version.GetBinarySerialization(writer);
            }
            else
                writer.Write(false);
            BaseSerializationHelper.GetBinarySerialization(writer, ClientIDs);
            BaseSerializationHelper.GetBinarySerialization(writer, ChildGroupingIDs);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            long iStreamVersion = reader.ReadOptimizedInt16();
            if (iStreamVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ClientGroupingID = reader.ReadGuid(); //ClientGroupingID As System.Guid
            GroupBackendName = reader.ReadString();  //GroupBackendName As String
            GroupType = reader.ReadOptimizedString(); //GroupType As String
            IntegrationID = reader.ReadOptimizedString(); //IntegrationID As String
            IntegrationID2 = reader.ReadOptimizedString(); //IntegrationID2 As String
            HierarchyID = reader.ReadOptimizedInt32(); //HierarchyID As Integer
            HierarchyLevel = reader.ReadByte(); //HierarchyLevel As Byte
            Deleted = reader.ReadBoolean(); //Deleted As Boolean
            ExcludeFromVendorExport = reader.ReadBoolean(); //ExcludeFromVendorExport As Boolean
            SelectedForExport = reader.ReadBoolean(); //SelectedForExport As Boolean
            GroupHierarchyID = reader.ReadOptimizedInt32();
            PKClientGroupID = reader.ReadOptimizedInt32();
            // Reads the presence flag written before Version. When it is false, Version keeps its
            // current value, which is null on a fresh object.
            if (reader.ReadBoolean())
            {
                var version = new ClientGroupingVersion();
                version.LoadBinarySerialization(reader);
                Version = version;
            }
            // The two ID sets come last and are read into the instances created by the
            // constructor.
            BaseSerializationHelper.LoadBinarySerialization(reader, ClientIDs);
            BaseSerializationHelper.LoadBinarySerialization(reader, ChildGroupingIDs);

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }

    /// <summary>
    /// List of ClientGroupingForAdmin with a dependency-ordered copy for import and a lookup that
    /// scans, since no hash index is kept.
    /// </summary>
    [Serializable]
    public class ClientGroupingForAdminList : WELLERIABinarySerializationList<ClientGroupingForAdmin>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ClientGroupingForAdminList()
        {
        }

        public ClientGroupingForAdminList(int capacity) : base(capacity)
        {
        }

        public ClientGroupingForAdminList(IEnumerable<ClientGroupingForAdmin> list) : base(list)
        {
        }

        public ClientGroupingForAdminList SortForImport()
        {
            // Lists of 0 or 1 items need no ordering and are returned as a plain copy. Every path
            // returns a new list and leaves this one unchanged.
            if (Count <= 1)
                return new ClientGroupingForAdminList(this);

            //The important thing here is that we send groups ordered such that when we get to a group, we already have available
            //all of its children.  First, add all groups that have no children.  Then, go through the rest of what is left.
            //Add all of the groups whose children have already been added (use isSubset).  We'll end up looping through all of them,
            //but this should still sort stuff properly.

            HashSet<Guid> AddedGroups = new HashSet<Guid>(); //list of added groups
            ClientGroupingForAdminList ListToReturn = new ClientGroupingForAdminList(Count); //list that we're returning
            bool bDone = true;
            // Each pass appends every unplaced group whose ChildGroupingIDs are all placed
            // already. Example: [A(child B), B(child C), C] gives [C] after pass 1, [C, B] after
            // pass 2 and [C, B, A] after pass 3. A later item whose ClientGroupingID was already
            // placed is never appended, so the result can hold fewer items.
            do
            {
                // Reset on each pass. Any addition clears it so another pass runs, because a group
                // placed late in this pass may unblock one that appeared earlier in the list.
                bDone = true;
                //go through and add everything really quick
                //no group children
                foreach (ClientGroupingForAdmin Group in this)
                    if (!AddedGroups.Contains(Group.ClientGroupingID) && Group.ChildGroupingIDs.IsSubsetOf(AddedGroups))
                    {
                        AddedGroups.Add(Group.ClientGroupingID);
                        ListToReturn.Add(Group);
                        bDone = false;
                    }
            } while (!bDone && Count != ListToReturn.Count);
            // True only when the last pass placed nothing, so the remaining groups can never pass
            // the subset test; examples are cycles and children missing from this list. They are
            // appended in original order. If every item was placed, bDone is false and this step
            // is skipped.
            if (bDone)
            {
                //go through anything that is left that is not a subset
                foreach (ClientGroupingForAdmin Group in this)
                    if (!AddedGroups.Contains(Group.ClientGroupingID))
                        ListToReturn.Add(Group);
            }
            return ListToReturn;
        }

        /// <summary>
        /// This function will go through each grouping in this list then check to see if the ID matches the ID/IntegrationIDs passed into the function
        /// </summary>
        /// <param name="ID">The Group ID</param>
        /// <param name="IntegrationID">IntegrationID</param>
        /// <param name="IntegrationID2">IntegrationID2</param>
        public bool Contains(Guid ID, string IntegrationID, string IntegrationID2)
        {
            // Stops at the first grouping whose IsClientGrouping matches; an empty list returns
            // false.
            bool bExists = false;
            foreach (ClientGroupingForAdmin obj in this)
            {
                bExists = obj.IsClientGrouping(ID, IntegrationID, IntegrationID2);
                if (bExists)
                    break;
            }
            return bExists;
        }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            // Same empty-list rule as ClientGroupingList: nothing is written when Count is 0.
            if (Count == 0)
                return;
            writer.WriteStartElement("ClientGroupings");
            foreach (ClientGroupingForAdmin item in this)
                item.GetSerialization(writer);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode groupingsNode)
        {
            if (groupingsNode == null)
                return;
            // Items are appended through the ordinary Add, since this list keeps no index.
            foreach (XmlNode node in groupingsNode.ChildNodes)
            {
                var grouping = new ClientGroupingForAdmin();
                grouping.LoadSerialization(node);
                Add(grouping);
            }
        }
        #endregion

        #region ** compression
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof (ClientGroupingForAdmin); }
        }
        #endregion
    }

    /// <summary>
    /// Version stamp of a grouping, made up of an ID, a number and a date. It is nested inside
    /// ClientGroupingForAdmin under the element name "Version".
    /// </summary>
    [Serializable()]
    public class ClientGroupingVersion : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        public int VersionID { get; set; }
        public int VersionNumber { get; set; }
        public DateTime VersionDate { get; set; }

        public ClientGroupingVersion()
        {
        }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("Version");
            writer.WriteElementString("ID", VersionID.ToString());
            // The inner element for VersionNumber is also named "Version"; only its nesting level
            // sets it apart from the wrapper.
            writer.WriteElementString("Version", VersionNumber.ToString());
            // The date is written with the invariant culture, and LoadSerialization parses it the
            // same way, so the round trip does not depend on the machine's locale.
            writer.WriteElementString("VersionDate", VersionDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode groupNode)
        {
            foreach (XmlNode node in groupNode.ChildNodes)
                switch (node.Name)
                {
                    case "ID":
                        VersionID = int.Parse(node.InnerText);
                        break;
                    case "Version":
                        VersionNumber = int.Parse(node.InnerText);
                        break;
                    case "VersionDate":
                        VersionDate = DateTime.Parse(node.InnerText, System.Globalization.CultureInfo.InvariantCulture);
                        break;
                }
        }
        #endregion

        #region ** compression
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //FOR ANY NEW FIELD, ADD THIS ROW IF IT IS NOT ALREADY THERE:
            writer.WriteOptimized(m_iBinarySerializeVersion); // ** version
            // The ints here use plain Write, unlike ClientGroupingForAdmin, so the loader must use
            // ReadInt32 rather than ReadOptimizedInt32.
            writer.Write(VersionID);
            writer.Write(VersionNumber);
            writer.Write(VersionDate);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            long iStreamVersion = reader.ReadOptimizedInt16();
            if (iStreamVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            VersionID = reader.ReadInt32();
            VersionNumber = reader.ReadInt32();
            VersionDate = reader.ReadDateTime();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        public override string ToString()
        {
            // VersionNumber 3 gives "V3 - " followed by the date in the current culture's short
            // date format.
            return "V" + VersionNumber.ToString() + " - " + VersionDate.ToShortDateString();
        }
    }

    /// <summary>
    /// List of ClientGroupingVersion under a ClientGroupingVersionList element. An empty list
    /// writes nothing, and a null node loads nothing.
    /// </summary>
    [Serializable()]
    public class ClientGroupingVersionList : WELLERIABinarySerializationList<ClientGroupingVersion>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ClientGroupingVersionList()
        {
        }

        public ClientGroupingVersionList(int capacity) : base(capacity)
        {
        }

        public ClientGroupingVersionList(IEnumerable<ClientGroupingVersion> list) : base(list) { }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            if (Count == 0)
                return;
            writer.WriteStartElement("ClientGroupingVersionList");
            foreach (ClientGroupingVersion item in this)
                item.GetSerialization(writer);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode hierarchiesNode)
        {
            if (hierarchiesNode == null)
                return;
            foreach (XmlNode node in hierarchiesNode.ChildNodes)
            {
                var hierarchy = new ClientGroupingVersion();
                hierarchy.LoadSerialization(node);
                Add(hierarchy);
            }
        }
        #endregion

        #region ** compression
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(ClientGroupingVersion); }
        }
        #endregion
    }

    /// <summary>
    /// Named hierarchy with an update stamp, where DateTime.MinValue in LastUpdated means it was
    /// never set.
    /// </summary>
    [Serializable()]
    public class ClientGroupingHierarchy : WELLERIABinarySerialization
    {
        private const short m_iBinarySerializeVersion = 1;
        public int ID { get; set; }
        public string Name { get; set; }
        public DateTime LastUpdated { get; set; }

        public ClientGroupingHierarchy()
        {
            // MinValue is the value GetSerialization checks before leaving LastUpdated out of the
            // XML.
            LastUpdated = DateTime.MinValue;
        }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("ClientGroupingHierarchy");
            writer.WriteElementString("ID", ID.ToString());
            writer.WriteElementString("Name", Name);
            // Because LastUpdated is skipped when unset, a missing element loads as MinValue on a
            // fresh object. The binary form always carries it.
            if (LastUpdated != DateTime.MinValue)
                writer.WriteElementString("LastUpdated", LastUpdated.ToString(System.Globalization.CultureInfo.InvariantCulture));
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode groupNode)
        {
            foreach (XmlNode node in groupNode.ChildNodes)
                switch (node.Name)
                {
                    case "ID":
                        ID = int.Parse(node.InnerText);
                        break;
                    case "Name":
                        Name = node.InnerText;
                        break;
                    case "LastUpdated":
                        LastUpdated = DateTime.Parse(node.InnerText, System.Globalization.CultureInfo.InvariantCulture);
                        break;
                }
        }
        #endregion

        #region ** compression
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //FOR ANY NEW FIELD, ADD THIS ROW IF IT IS NOT ALREADY THERE:
            writer.WriteOptimized(m_iBinarySerializeVersion); // ** version

            // Writes ID as a plain Int32, Name with Write and then LastUpdated; the loader reads
            // them in this order with ReadInt32, ReadString and ReadDateTime.
            writer.Write(ID);
            writer.Write(Name);
            writer.Write(LastUpdated);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            long iStreamVersion = reader.ReadOptimizedInt16();
            if (iStreamVersion != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadInt32();
            Name = reader.ReadString();
            LastUpdated = reader.ReadDateTime();

            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        public override string ToString()
        {
            // Returns an empty string instead of null when Name is unset.
            return ((Name) ?? string.Empty);
        }
    }

    /// <summary>
    /// List of ClientGroupingHierarchy under a ClientGroupingHierarchies element, with the same
    /// empty and null rules as the other lists.
    /// </summary>
    [Serializable()]
    public class ClientGroupingHierarchyList : WELLERIABinarySerializationList<ClientGroupingHierarchy>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ClientGroupingHierarchyList()
        {
        }

        public ClientGroupingHierarchyList(int capacity) : base(capacity)
        {
        }

        public ClientGroupingHierarchyList(IEnumerable<ClientGroupingHierarchy> list) : base(list) { }

        #region ** serialization
        public void GetSerialization(XmlWriter writer)
        {
            if (Count == 0)
                return;
            writer.WriteStartElement("ClientGroupingHierarchies");
            foreach (ClientGroupingHierarchy item in this)
                item.GetSerialization(writer);
            writer.WriteEndElement();
        }

        public void LoadSerialization(XmlNode hierarchiesNode)
        {
            if (hierarchiesNode == null)
                return;
            foreach (XmlNode node in hierarchiesNode.ChildNodes)
            {
                var hierarchy = new ClientGroupingHierarchy();
                hierarchy.LoadSerialization(node);
                Add(hierarchy);
            }
        }
        #endregion

        #region ** compression
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(ClientGroupingHierarchy); }
        }
        #endregion
    }
}
