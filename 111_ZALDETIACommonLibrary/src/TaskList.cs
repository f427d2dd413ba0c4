/*
 * Keeps Task objects in a serializable list and adds lookup by name and by TaskID. Both lookups
 * scan linearly, return the first match, and return null when nothing matches. The XML form wraps
 * each task's own XML in a TaskList element. Loading clears the list first, then turns every child
 * node of the root into a new Task.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class TaskList : WELLERIABinarySerializationList<Task>
    {
        #region Constants
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Methods
        
        public Task this[string name]
        {
            get
            {
                foreach (Task oTask in this)
                {
                    if (oTask.Name == name)
                    {
                        return oTask;
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Matches on the TaskID property, not on a position in the list. For example, this[7]
        /// returns the first task whose TaskID is 7.
        /// </summary>
        public Task this[int taskID]
        {
            get
            {
                foreach (Task oTask in this)
                {
                    if (oTask.TaskID == taskID)
                    {
                        return oTask;
                    }
                }

                return null;
            }
        }
        #endregion

        #region Serializing

        /// <summary>
        /// The loop variable is typed Task, so the non-virtual Task.GetSerialization runs even for
        /// derived items. Each result is inserted as raw XML.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            wWriter.WriteStartElement("TaskList");

            foreach (Task oTask in this)
            {
                wWriter.WriteRaw(oTask.GetSerialization());
            }

            wWriter.WriteEndElement();

            wWriter.Flush();
            wWriter.Close();

            return sbXML.ToString();
        }


        public void LoadSerialization(string sXML)
        {
            XmlDocument objXMLDom = new XmlDocument();
            objXMLDom.LoadXml(sXML);
            XmlElement nodeParent = objXMLDom.DocumentElement;

            // Clears first, so the list holds only what the string describes, even if parsing a
            // later task throws.
            Clear();

            foreach (XmlNode node in nodeParent.ChildNodes)
            {
                Task oTask = new Task();
                oTask.LoadSerialization(node);
                Add(oTask);
            }
        }
        #endregion

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(Task); }
        }
    }
}
