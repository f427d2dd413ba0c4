/*
 * Holds the links between quote tasks and offers lookup by instance numbers, cloning onto another
 * task list, and XML and binary loading that resolve each link's tasks from a supplied
 * QuoteTaskList.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteWFLinkList : WorkflowLinkList
    {
        #region Constructors

        public QuoteWFLinkList()
            : base() { }

        #endregion

        /// <summary>
        /// Returns the first link whose parent and child instance numbers both match, or null.
        /// </summary>
        public QuoteWFLink GetLink(int iParentID, int iChildID)
        {
            foreach (QuoteWFLink link in this)
            {
                if (link.ParentTask.Instance == iParentID && link.ChildTask.Instance == iChildID)
                    return link;
            }

            return null;
        }

        /// <summary>
        /// Given the list produced by QuoteTaskList.Clone, each copied link points at the copied
        /// tasks.
        /// </summary>
        public QuoteWFLinkList Clone(QuoteTaskList alTasks)
        {
            QuoteWFLinkList clone = new QuoteWFLinkList();
            foreach (QuoteWFLink link in this)
                clone.Add(link.Clone(alTasks));

            return clone;
        }

        #region Serialization Methods

        /// <summary>
        /// Wraps each link's own XML, inserted raw, in a QuoteWFLinkList element that
        /// LoadSerialization reads back.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            w.WriteStartElement("QuoteWFLinkList");
            foreach (QuoteWFLink link in this)
                w.WriteRaw(link.GetSerialization());
            w.WriteEndElement();

            w.Flush();
            w.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Clears existing links only after the XML parses, then builds one link per child of the
        /// root, resolving tasks from alQuoteTasks.
        /// </summary>
        public void LoadSerialization(string sXML, QuoteTaskList alQuoteTasks)
        {
            XmlDocument doc = new XmlDocument();

            doc.LoadXml(sXML);

            XmlElement rootNode = doc.DocumentElement;

            this.Clear();

            foreach (XmlNode child in rootNode.ChildNodes)
            {
                QuoteWFLink item = new QuoteWFLink();
                item.LoadSerialization(child, alQuoteTasks);
                Add(item);
            }
        }

        #endregion

        #region Binary Serialization

        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(QuoteWFLink); }
        }


        /// <summary>
        /// Expects a version number and then an item count, and reads that many links, each
        /// resolving its tasks from alQuoteTasks; the reader is left open for the caller.
        /// </summary>
        public void LoadBinarySerialization(SerializationReader reader, QuoteTaskList alQuoteTasks)
        {
            short iVersion = reader.ReadOptimizedInt16();

            if (iVersion != BinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int iNumberOfItems = reader.ReadOptimizedInt32();

            for (int iItemIndex = 0; iItemIndex < iNumberOfItems; ++iItemIndex)
            {
                QuoteWFLink item = new QuoteWFLink();
                item.LoadBinarySerialization(reader, alQuoteTasks);
                Add(item);
            }
        }
        #endregion
    }
}
