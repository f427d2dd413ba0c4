/*
 * Keeps a list of ProjectAnswer items. The list can be cloned item by item, searched by question
 * ID, and turned into XML and back. Each answer's own XML is nested as escaped text inside the
 * list's XML. Binary serialization comes from the base list, which gets its version number and
 * child type from the two overrides at the end.
 */
using System;
using System.Data.SqlClient;
using System.Text;
using System.Xml;
using System.IO;

using WeltaRia.WebCommon;


namespace ZALDETIA.CommonLibrary.Quotation
{
    public class ProjectAnswerList : WELLERIABinarySerializationList<ProjectAnswer>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ProjectAnswerList() { }

        /// <summary>
        /// Builds each entry with the ProjectAnswer copy constructor, so the new list holds new
        /// answer objects rather than the same ones.
        /// </summary>
        public ProjectAnswerList(ProjectAnswerList projectQuestionsToClone)
        {
            foreach (ProjectAnswer pQuestion in projectQuestionsToClone)
            {
                this.Add(new ProjectAnswer(pQuestion));
            }
        }
        /// <summary>
        /// Returns the first answer whose QuestionID matches, or null when none does.
        /// </summary>
        public ProjectAnswer GetQuestionByID(int ID)
        {
            ProjectAnswer foundQuestion = null;
            foreach (ProjectAnswer pAnswer in this)
            {
                if (pAnswer.QuestionID == ID)
                {
                    foundQuestion = pAnswer;
                    break;
                }
            }
            return foundQuestion;
        }

        public string GetSerialization()
        {
            StringBuilder sbBuff = new StringBuilder();
            XmlWriter xWriter = XmlWriter.Create(sbBuff, XmlSettingHelper.GetSettings());
            xWriter.WriteStartElement("ProjectAnswerList");

            // Each answer's XML string is written as text content, so it is escaped, not nested as
            // elements. LoadSerialization reads it back through InnerText, which unescapes it.
            foreach (ProjectAnswer pAnswer in this)
            {
                xWriter.WriteStartElement("ProjQuestion");
                xWriter.WriteString(pAnswer.GetSerialization());
                xWriter.WriteEndElement();
            }
            xWriter.WriteEndElement();
            xWriter.Flush();
            xWriter.Close();
            return sbBuff.ToString();
        }

        public ProjectAnswerList LoadSerialization(string serialization)
        {
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(serialization);
            XmlNode xNode = xDoc.DocumentElement;
            return this.LoadSerialization(xNode);
        }

        /// <summary>
        /// Expects the node that contains a list of ProjectAnswers to be the parent <see cref="XmlNode"/>
        /// </summary>
        /// <param name="parentNode"></param>
        /// <returns></returns>
        public ProjectAnswerList LoadSerialization(XmlNode parentNode)
        {
            // Clears first, so loading replaces the current contents instead of adding to them.
            Clear();
            foreach (XmlNode xChild in parentNode.ChildNodes)
            {
                // Child element names are not checked. Every child with non-empty text is treated
                // as one serialized answer, and empty children are skipped.
                if (!String.IsNullOrEmpty(xChild.InnerText))
                {
                    this.Add(new ProjectAnswer().LoadSerialization(xChild.InnerText));
                }
            }
            return this;
        }
        #region WELLERIABinarySerialization Abstract Implementation
        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(ProjectAnswer); }
        }
        #endregion
    }
}
