using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// A list of entries that can be flat or nested as a tree. Serialization always writes the flat
    /// form and rebuilds the tree, using ParentID and RootID, after writing or loading.
    /// </summary>
    public class NotificationList : WELLERIABinarySerializationList<Notification>
    {
        private const short m_iBinarySerializeVersion = 1;

        private Guid m_gRootID;

        /// <summary>
        /// Creates an empty list.
        /// </summary>
        public NotificationList()
            : this(Guid.Empty)
        { }

        /// <summary>
        /// Creates an empty list with the specified root identifier.
        /// </summary>
        public NotificationList(Guid guid)
        {
            m_gRootID = guid;
        }

        /// <summary>
        /// Gets the notification with the specified element.
        /// </summary>
        /// <param name="id">The unqiue identifier of the element to retrieve.</param>
        /// <returns>The notification with the specified id.</returns>
        public Notification this[Guid id]
        {
            get
            {
                // Only this level is searched. Use RemoveNotification for a recursive lookup.
                foreach (Notification n in this)
                    if (n.NotificationID.Equals(id))
                        return n;

                return null;
            }
        }

        /// <summary>
        /// The root identifier to build the tree from.
        /// </summary>
        public Guid RootID
        {
            get { return m_gRootID; }
            set { m_gRootID = value; }
        }

        /// <summary>
        /// Retrieves all notifications that pertain to the specified task.
        /// </summary>
        /// <param name="taskID">The task's identifier.</param>
        public NotificationList GetNotificationsForTask(int taskID)
        {
            // Only top-level entries are checked; matching entries nested in children are not
            // returned.
            NotificationList al = new NotificationList(m_gRootID);
            foreach (Notification n in this)
            {
                if (n.AffectedTaskID == taskID)
                    al.Add(n);
            }
            return al;
        }

        /// <summary>
        /// Removes all notifications that have to do with the specified task.
        /// </summary>
        /// <param name="oTask">The task whose notifications need to be removed.</param>
        public void RemoveNotificationsForTask(QuoteTask oTask)
        {
            RemoveNotificationsForTask(oTask, false);
        }

        /// <summary>
        /// Removes all notifications that have to do with the specified task.
        /// </summary>
        /// <param name="oTask">The task whose notifications need to be removed.</param>
        /// <param name="removeChildren">True to remove all children tasks.</param>
        public void RemoveNotificationsForTask(QuoteTask oTask, bool removeChildren)
        {
            // Removals are made on a copy because this list is being enumerated in the loop, and
            // removing from it directly would throw.
            NotificationList tmpList = new NotificationList(m_gRootID);
            tmpList.AddRange(this);
            QuoteTaskList children = new QuoteTaskList();
            foreach (Notification n in this)
            {
                // Tasks are compared by reference, not by Instance.
                if (n.AffectedTask == oTask)
                    tmpList.Remove(n);
                else if (removeChildren && n.TriggeringTask == oTask && n.Action == NotificationActions.MoveTask)
                    children.Add(n.AffectedTask);
                else if (removeChildren && n.TriggeringTask == oTask && n.Action == NotificationActions.ChangeDeadline)
                    tmpList.Remove(n);
                else if (n.NotificationList.Count > 0)
                    n.NotificationList.RemoveNotificationsForTask(oTask, removeChildren);
            }

            foreach (QuoteTask child in children)
                tmpList.RemoveNotificationsForTask(child, true);

            Clear();
            AddRange(tmpList);
        }

        /// <summary>
        /// Removes the specified notification from the current list.
        /// </summary>
        /// <param name="oRemove">The notification to remove.</param>
        /// <returns>True if the notification was found and removed.</returns>
        public bool RemoveNotification(Notification oRemove)
        {
            Notification oFound = this[oRemove.NotificationID];
            if (oFound != null)
            {
                Remove(oFound);
                return true;
            }
            else
            {
                foreach (Notification n in this)
                {
                    if (n.NotificationList.RemoveNotification(oRemove))
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Places each notification in its proper place in the inheritance list.
        /// </summary>
        /// <param name="parentID">The parentID whose children need to be found.</param>
        /// <param name="alTree">The list being built.</param>
        /// <returns>The new list with the tree parsed.</returns>
        private NotificationList BuildTree(Guid parentID, NotificationList alTree)
        {
            // A working copy shrinks as entries are placed, so deeper levels never place the same
            // entry twice. Only alTree is enumerated, so changing the copy is allowed.
            NotificationList alClone = new NotificationList();
            NotificationList alNew = new NotificationList(parentID);
            alClone.AddRange(alTree);

            foreach (Notification n in alTree)
            {
                if (n.ParentID.Equals(parentID))
                {
                    alNew.Add(n);
                    alClone.Remove(n);
                    // The child search gets the shrunken copy, yet siblings removed later at this
                    // level remain in it. An entry already placed at this level can also be placed
                    // again as a deeper child if ParentIDs form a loop.
                    n.NotificationList = BuildTree(n.NotificationID, alClone);
                }
            }

            // Entries whose ParentID never connects to parentID are dropped from the result. Each
            // level is ordered by target date, earliest first.
            alNew.Sort(CompareByNotificationsTargetDate);

            return alNew;
        }

        /// <summary>
        /// Places each notification in its proper place in the inheritance list.
        /// </summary>
        public void BuildTree()
        {
            NotificationList alTree = BuildTree(m_gRootID, this);

            Clear();
            AddRange(alTree);
        }

        /// <summary>
        /// Removes all inheritance from the current notifications.
        /// </summary>
        public void UnbuildTree()
        {
            NotificationList alUnbuilt = new NotificationList(m_gRootID);
            foreach (Notification n in this)
            {
                // Nesting is flattened depth-first, with each parent ahead of its descendants. The
                // child lists are emptied so that BuildTree can rebuild them from ParentID.
                alUnbuilt.Add(n);
                n.NotificationList.UnbuildTree();
                alUnbuilt.AddRange(n.NotificationList);
                n.NotificationList.Clear();
            }

            Clear();
            AddRange(alUnbuilt);
        }

        /// <summary>
        /// Returns a clone of the entire list with new quote guids.
        /// </summary>
        public NotificationList Clone(Guid quoteID, string quoteNumber)
        {
            return Clone(quoteID, quoteNumber, Guid.Empty);
        }

        /// <summary>
        /// Returns a clone of the entire list with new quote and parent reference guids.
        /// </summary>
        public NotificationList Clone(Guid quoteID, string quoteNumber, Guid parentID)
        {
            NotificationList al = new NotificationList(parentID);
            foreach (Notification n in this)
                al.Add(n.Clone(quoteID, quoteNumber, parentID));

            // Clones get new ids, but their ParentID is the parentID passed in, so a later
            // BuildTree keyed on RootID still finds them.
            al.Sort(CompareByNotificationsTargetDate);
            return al;
        }

        /// <summary>
        /// Allows sorting of task lists based on their target dates.
        /// </summary>
        public static int CompareByNotificationsTargetDate(Notification n1, Notification n2)
        {
            return n1.TargetDate.CompareTo(n2.TargetDate);
        }

        /// <summary>
        /// Gets the xml serialization of the notification list.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXml = new StringBuilder();
            XmlWriter sw = XmlWriter.Create(sbXml, XmlSettingHelper.GetSettings());

            sw.WriteStartElement("NotificationList");
            {
                sw.WriteStartElement("RootID");
                sw.WriteString(RootID.ToString());
                sw.WriteEndElement();

                // This writes a flat sequence and restores the tree afterwards. The live list is
                // changed during the call, and if writing throws it is left flat.
                UnbuildTree();
                sw.WriteStartElement("Notifications");
                foreach (Notification n in this)
                    sw.WriteRaw(n.GetSerialization());
                sw.WriteEndElement();

                // The tree is rebuilt from RootID. An entry whose ParentID no longer leads back to
                // RootID is lost from the list at this point.
                BuildTree();
            }
            sw.WriteEndElement();
            sw.Flush();
            sw.Close();

            return sbXml.ToString();
        }

        /// <summary>
        /// Reads the serialized xml into the current object.
        /// </summary>
        /// <param name="sXML">The xml representing the notification list object.</param>
        public void LoadSerialization(string sXML)
        {
            LoadSerialization(sXML, new QuoteTaskList());
        }

        /// <summary>
        /// Reads the serialized xml into the current object.
        /// </summary>
        /// <param name="sXML">The xml representing the notification list object.</param>
        /// <param name="alQuoteTasks">A list of tasks referenced by the notifications.</param>
        public void LoadSerialization(string sXML, QuoteTaskList alQuoteTasks)
        {
            XmlDocument tdXmlDoc = new XmlDocument();
            tdXmlDoc.LoadXml(sXML);
            XmlElement eRoot = tdXmlDoc.DocumentElement;
            
            XmlNode tNode = eRoot.SelectSingleNode("RootID");
            if (tNode != null) RootID = new Guid(tNode.InnerText);

            tNode = eRoot.SelectSingleNode("Notifications");

            Clear();
            // This throws if the "Notifications" element is missing, since tNode is then null.
            foreach (XmlNode oChild in tNode.ChildNodes)
            {
                Notification c = new Notification();
                // Each entry is loaded flat and then nested by BuildTree below, because the writer
                // stores the list unbuilt.
                c.LoadSerialization(oChild, alQuoteTasks);
                Add(c);
            }
            BuildTree();
        }

        /// <summary>
        /// The current version of the binary serialization.
        /// </summary>
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// The type of object this list contains.
        /// </summary>
        protected override Type ChildObjectType
        {
            get { return typeof(Notification); }
        }

        /// <summary>
        /// Returns a serialized <see cref="byte">byte array</see> containing the current class contents.
        /// Utilizes an optimized binary serialization technique.
        /// </summary>
        /// <param name="writer">A <see cref="SerializationWriter"/> class object that has already be initiated with the current version.</param>
        /// <param name="CalledFromParent">A bool indicating whether or not the method is being called from a parent class.
        /// If it is being called from a parent class the <paramref name="writer">SerializationWriter</paramref> is not stripped to a byte array and the write is not completed.</param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // The base class writes the flat list and RootID follows it. The loaders read back in
            // that same order.
            UnbuildTree();
            base.GetBinarySerialization(writer, true);
            
            writer.WriteOptimized(RootID);

            BuildTree();
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Retrives a class from the serialized data contained in the <c>SerializationReader</c>
        /// </summary>
        /// <param name="reader">A <see cref="SerializationReader"/> class object positioned at the next object to be reteieved and of the correct serialization version possessed by the current class.</param>
        /// <param name="CalledFromParent">A bool indicating whether or not the method is being called from a parent class.
        /// If it is being called from a parent class the <paramref name="reader">SerializationReader</paramref> is not closed.</param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            base.LoadBinarySerialization(reader, true);

            RootID = reader.ReadOptimizedGuid();
            BuildTree();
            if (!CalledFromParent) reader.Close();
        }

        /// <summary>
        /// Retrives a class from the serialized data contained in the <c>SerializationReader</c>
        /// </summary>
        /// <param name="reader">A <see cref="SerializationReader"/> class object positioned at the next object to be reteieved and of the correct serialization version possessed by the current class.</param>
        /// <param name="alQuoteTasks"> a list of quote tasks </param>
        public void LoadBinarySerialization(SerializationReader reader, QuoteTaskList alQuoteTasks)
        {
            short iBinarySerializeVersion = 0;

            iBinarySerializeVersion = reader.ReadOptimizedInt16();
            // This must copy the base class format by hand, version then count then items then
            // RootID, so that entries can be linked to alQuoteTasks while loading.
            if (iBinarySerializeVersion != BinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int count = reader.ReadOptimizedInt32();
            for (int i = 0; i < count; i++)
            {
                Notification n = new Notification();
                n.LoadBinarySerialization(reader, alQuoteTasks);

                Add(n);
            }

            RootID = reader.ReadOptimizedGuid();

            BuildTree();
        }
    }
}
