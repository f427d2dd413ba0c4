using WeltaRia.WebCommon;
using System;
using System.ComponentModel;
using System.Text;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region  ProjectAnswer
    /// <summary>
    /// A recorded answer to one question in a project. Defaults (QuestionID -1, empty name and
    /// answer) are left out of the markup form.
    /// </summary>
    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class ProjectAnswer : WELLERIABinarySerialization
    {
        #region Construction

        public ProjectAnswer()
        {
            Initialize();
        }
        /// <summary>
        /// Copies all three fields. They are an int and strings, so the copy shares no state with
        /// the source.
        /// </summary>
        public ProjectAnswer(ProjectAnswer questionToClone)
        {
            Initialize();

            QuestionID = questionToClone.QuestionID;
            DisplayName = questionToClone.DisplayName;
            Answer = questionToClone.Answer;
        }

        #endregion

        #region Serialization

        #region Xml

        /// <summary>
        /// Writes only non-default fields, so a new answer serializes to an empty ProjectAnswer
        /// element.
        /// </summary>
        public string GetSerialization()
        {
            ProjectAnswer defaultAnswer = new ProjectAnswer();

            StringBuilder sb = new StringBuilder();

            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // display only non-default properties for better readability
            xw.WriteStartElement("ProjectAnswer");
            if (QuestionID != defaultAnswer.QuestionID)
            {
                xw.WriteStartElement("QuestionID");
                xw.WriteString(QuestionID.ToString());
                xw.WriteEndElement();
            }
            if (DisplayName != defaultAnswer.DisplayName)
            {
                xw.WriteStartElement("DisplayName");
                xw.WriteString(DisplayName);
                xw.WriteEndElement();
            }
            if (Answer != defaultAnswer.Answer)
            {
                xw.WriteStartElement("Answer");
                xw.WriteString(Answer);
                xw.WriteEndElement();
            }
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public ProjectAnswer LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Assigns in place and returns this. Absent or empty elements keep their current values,
        /// and unknown elements are ignored.
        /// </summary>
        public ProjectAnswer LoadSerialization(System.Xml.XmlNode parentNode)
        {
            foreach (XmlNode childNode in parentNode.ChildNodes)
            {
                if (!String.IsNullOrEmpty(childNode.InnerText))
                {
                    switch (childNode.Name)
                    {
                        case "QuestionID":
                            QuestionID = int.Parse(childNode.InnerText);
                            break;
                        case "DisplayName":
                            DisplayName = childNode.InnerText;
                            break;
                        case "Answer":
                            Answer = childNode.InnerText;
                            break;
                    }
                }
            }
            return this;
        }

        #endregion

        #region Binary

        /// <summary>
        /// No bit flags are used. The three fields follow the version in this order, which
        /// LoadBinarySerialization must match.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(QuestionID);
            writer.Write(DisplayName);
            writer.Write(Answer);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            // A mismatched version throws before any field is assigned.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            QuestionID = reader.ReadOptimizedInt32();
            DisplayName = reader.ReadString();
            Answer = reader.ReadString();

            // Nested loads leave the reader open for the parent.
            if (!calledFromParent)
                reader.Close();
        }

        #endregion

        #endregion

        #region Properties

        public Int32 QuestionID { get; set; }
        public String DisplayName { get; set; }
        public String Answer { get; set; }

        #endregion

        #region Private Methods

        private void Initialize()
        {
            QuestionID = -1;
            DisplayName = String.Empty;
            Answer = String.Empty;
        }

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

        #endregion
    }
    #endregion
}
