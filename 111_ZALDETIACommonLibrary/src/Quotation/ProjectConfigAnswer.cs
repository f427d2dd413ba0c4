using System;
using System.Text;
using System.IO;

using System.Xml;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region ProjectConfigAnswer
    /// <summary>
    /// One allowed answer of a configuration question, linked by QuestionID. Default values (ids
    /// -1, empty value, not deleted) are left out of the markup form.
    /// </summary>
    public class ProjectConfigAnswer : WELLERIABinarySerialization
    {
        #region Construction

        public ProjectConfigAnswer()
        {
            this.Initialize();
        }
        /// <summary>
        /// Copies every field. All fields are values or strings, so the copy shares no state with
        /// the source.
        /// </summary>
        public ProjectConfigAnswer(ProjectConfigAnswer answerToClone)
        {
            this.Initialize();

            this.QuestionID = answerToClone.QuestionID;
            this.AnswerID = answerToClone.AnswerID;
            this.AnswerValue = answerToClone.AnswerValue;
            this.Deleted = answerToClone.Deleted;
        }

        #endregion

        #region Serialization

        #region Xml

        /// <summary>
        /// Writes only fields that differ from a new instance, so a default answer serializes to an
        /// empty ProjectConfigAnswer element.
        /// </summary>
        public string GetSerialization()
        {
            ProjectConfigAnswer defaultAnswer = new ProjectConfigAnswer();

            StringBuilder sb = new StringBuilder();

            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // display only non-default properties for better readability
            xw.WriteStartElement("ProjectConfigAnswer");
            if (QuestionID != defaultAnswer.QuestionID)
            {
                xw.WriteStartElement("QuestionID");
                xw.WriteString(QuestionID.ToString());
                xw.WriteEndElement();
            }
            if (AnswerID != defaultAnswer.AnswerID)
            {
                xw.WriteStartElement("AnswerID");
                xw.WriteString(AnswerID.ToString());
                xw.WriteEndElement();
            }
            if (AnswerValue != defaultAnswer.AnswerValue)
            {
                xw.WriteStartElement("AnswerValue");
                xw.WriteString(AnswerValue);
                xw.WriteEndElement();
            }
            if (Deleted != defaultAnswer.Deleted)
            {
                xw.WriteStartElement("Deleted");
                xw.WriteString(Deleted.ToString());
                xw.WriteEndElement();
            }
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public ProjectConfigAnswer LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Assigns in place and returns this. An absent or empty element keeps the current value,
        /// so an empty AnswerValue never overwrites a non-empty one. Unknown elements are ignored.
        /// </summary>
        public ProjectConfigAnswer LoadSerialization(System.Xml.XmlNode parentNode)
        {
            foreach (XmlNode childNode in parentNode.ChildNodes)
            {
                if (!String.IsNullOrEmpty(childNode.InnerText))
                {
                    switch (childNode.Name)
                    {
                        case "QuestionID":
                            this.QuestionID = int.Parse(childNode.InnerText);
                            break;
                        case "AnswerID":
                            this.AnswerID = int.Parse(childNode.InnerText);
                            break;
                        case "AnswerValue":
                            this.AnswerValue = childNode.InnerText;
                            break;
                        case "Deleted":
                            // bool.Parse accepts the "True"/"False" text that GetSerialization
                            // writes, in any letter case.
                            this.Deleted = bool.Parse(childNode.InnerText);
                            break;
                    }
                }
            }
            return this;
        }

        #endregion

        #region Binary

        /// <summary>
        /// The order (version, QuestionID, AnswerID, AnswerValue, flags) must match
        /// LoadBinarySerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(QuestionID);
            writer.WriteOptimized(AnswerID);
            writer.Write(AnswerValue);
            // Deleted is stored as a named bit. The key must match the one read back.
            flags["Deleted"] = Deleted;
            flags.GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            // Reading the version first lets an incompatible payload fail before any field
            // changes.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.QuestionID = reader.ReadOptimizedInt32();
            this.AnswerID = reader.ReadOptimizedInt32();
            this.AnswerValue = reader.ReadString();
            flags.LoadBinarySerialization(reader);
            this.Deleted = flags["Deleted"];

            // Nested loads leave the reader open for the parent.
            if (!calledFromParent)
                reader.Close();
        }

        #endregion

        #endregion

        #region Properties

        public int QuestionID { get; set; }
        public int AnswerID { get; set; }
        public string AnswerValue { get; set; }
        public bool Deleted { get; set; }

        #endregion

        #region Private Methods

        private void Initialize()
        {
            QuestionID = -1;
            AnswerID = -1;
            AnswerValue = String.Empty;
            Deleted = false;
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
