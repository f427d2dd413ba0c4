/*
 * Keeps WorkflowStep objects in a serializable list with deep cloning and lookup by step name or
 * by Order value. Both lookups return the first match in list order, or null when nothing matches.
 * The XML form wraps each step's own XML in a WorkflowStepList element. Loading clears the list
 * and then builds one step from every child node of the root, whatever that node's name.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class WorkflowStepList : WELLERIABinarySerializationList<WorkflowStep>
    {
        #region Constants
        private const short m_iBinarySerializeVersion = 1;
        #endregion

        #region Methods

        /// <summary>
        /// Clones each step as well, so editing the copy's steps leaves the original list's steps
        /// untouched.
        /// </summary>
        public WorkflowStepList Clone()
        {
            WorkflowStepList oNewStepList = new WorkflowStepList();
            foreach (WorkflowStep oStep in this)
            {
                oNewStepList.Add(oStep.Clone());
            }
            return oNewStepList;
        }
        #endregion

        #region Parsing

        public WorkflowStep this[string name]
        {
            get
            {
                foreach (WorkflowStep oStep in this)
                {
                    if (oStep.Name == name)
                    {
                        return oStep;
                    }
                }
                return null;
            }
        }


        /// <summary>
        /// Lookup this Step from the Order of the array
        /// </summary>
        public WorkflowStep this[int order]
        {
            // Compares against each step's Order property, not its index. If two steps share an
            // Order value, the one earlier in the list wins.
            get
            {
                foreach (WorkflowStep oStep in this)
                {
                    if (oStep.Order == order)
                    {
                        return oStep;
                    }
                }
                return null;
            }
        }

        #endregion

        #region Serializing

        public string GetSerialization()
        {
            StringBuilder sbXML = new StringBuilder();
            XmlWriter wWriter = XmlWriter.Create(sbXML, XmlSettingHelper.GetSettings());

            wWriter.WriteStartElement("WorkflowStepList");

            foreach (WorkflowStep oStep in this)
            {
                wWriter.WriteRaw(oStep.GetSerialization());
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

            Clear();

            // The local is named oCrew but holds a WorkflowStep. Each node is loaded into a fresh
            // step with constructor defaults, so elements missing from the node keep those
            // defaults.
            foreach (XmlNode node in nodeParent.ChildNodes)
            {
                WorkflowStep oCrew = new WorkflowStep();
                oCrew.LoadSerialization(node);
                Add(oCrew);
            }
        }
        #endregion

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(WorkflowStep); }
        }
    }
}
