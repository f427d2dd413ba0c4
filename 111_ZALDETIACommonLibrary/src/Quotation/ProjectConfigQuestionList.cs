using WeltaRia.WebCommon;
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region  ProjectConfigQuestionList
    /// <summary>
    /// Configuration questions with lookup by ID and a check for whether any question applies to a
    /// business segment.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter)), ListBindable(true)]
    public class ProjectConfigQuestionList : WELLERIABinarySerializationList<ProjectConfigQuestion>
    {
        #region Construction

        public ProjectConfigQuestionList()
            : base()
        {
        }

        /// <summary>
        /// Each question is copied with its copy constructor. The copies still share answer objects
        /// with the source.
        /// </summary>
        public ProjectConfigQuestionList(ProjectConfigQuestionList listToClone)
        {
            foreach (ProjectConfigQuestion pcnfQuestion in listToClone)
                this.Add(new ProjectConfigQuestion(pcnfQuestion));
        }

        #endregion

        #region Methods
        /// <summary>
        /// Determines if any of the question objects are ready to display.  Question objects will be 
        /// considered ready for display if they do not have a bus. segment set or if they have it set to 
        /// the same value as the provided segment id.  
        /// </summary>
        /// <param name="busSegID">Business Segment ID to evaluate for display based on.</param>
        /// <returns>True if any question objects are for display based on bus. segment value.</returns>
        public Boolean AnyQuestionsToDisplay(int busSegID)
        {
            // An empty list gives false for any segment. A negative busSegID gives true for any
            // non-empty list, even if every question is Deleted. Otherwise a non-deleted question
            // must have no segment (negative) or the same one. Example: segments 3 and -1
            // (deleted) with busSegID 5 give false; with busSegID 3 they give true.
            bool result = false;
            if (this.Count > 0)
            {
                //if the seg id is -1 then ALL questions should be displayed
                if (busSegID < 0)
                    result = true;

                if (!result)
                    foreach (ProjectConfigQuestion question in this)
                    {
                        if (!question.Deleted)
                        {
                            if (question.BusinessSegment < 0 || question.BusinessSegment == busSegID)
                            {
                                result = true;
                                break;
                            }
                        }
                    }
            }

            return result;
        }

        /// <summary>
        /// Returns the first question with the ID. When none matches, question is null and the
        /// result is false.
        /// </summary>
        public bool GetQuestionByID(int questionID, out ProjectConfigQuestion question)
        {
            bool found = false;
            question = null;
            foreach (ProjectConfigQuestion tempQuestion in this)
                if (tempQuestion.ID == questionID)
                {
                    found = true;
                    question = tempQuestion;
                    break;
                }

            return found;
        }
        #endregion

        #region Serialization

        #region Xml
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();

            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xw.WriteStartElement("ProjectConfigQuestionList");
            foreach (ProjectConfigQuestion projConfigQuestion in this)
            {
                xw.WriteStartElement("ProjConfigQuestion");
                // Each question's markup is embedded as escaped text and parsed again on load.
                xw.WriteString(projConfigQuestion.GetSerialization());
                xw.WriteEndElement();
            }
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public ProjectConfigQuestionList LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Clears first, then adds one question for each element that has text. Empty elements are
        /// skipped.
        /// </summary>
        public ProjectConfigQuestionList LoadSerialization(System.Xml.XmlNode parentNode)
        {
            this.Clear();
            foreach (XmlNode childNode in parentNode.ChildNodes)
            {
                if (!String.IsNullOrEmpty(childNode.InnerText))
                {
                    this.Add(new ProjectConfigQuestion().LoadSerialization(childNode.InnerText));
                }
            }
            return this;
        }

        #endregion

        #endregion

        #region Binary Serialization Members

        // This field tracks the internal state and binary compatibility of the serialization binary data.
        // Incompatible versions cannot and will not be deserialized.  This member must be incremented when
        // ever the binary serialization format and composition are to be incompatible with previous binary data.
        //
        // DEVELOPERS
        // Whenever this field is incremented make sure the threshold field in FENMEROSystemManager is updated
        // appropriately.  This member represents the local internal version and the threshold of the
        // service.  Since the service is always compatible with the version that is new and adds the next
        // feature, the threshold will mean the last version number of the previous update and the local
        // internal version will become the threshold if all new changes are tested and working.  This threshold
        // field will allow the client to automatically update between versions based on this value.
        private const short m_iBinarySerializeVersion = 1;

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }
        #endregion

        #region List Methods

        protected override Type ChildObjectType
        {
            get { return typeof(ProjectConfigQuestion); }
        }

        #endregion
    }
    #endregion
}
