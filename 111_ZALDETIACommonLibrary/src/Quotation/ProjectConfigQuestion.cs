/*
 * Holds one configurable quotation question (display text, order, business segment, type, three
 * flags and a list of ProjectConfigAnswer choices) and converts it to and from XML and a versioned
 * binary form. The XML form writes only properties that differ from a freshly initialized
 * instance. It nests each answer's own XML string as escaped text, which LoadSerialization parses
 * back through ProjectConfigAnswer.LoadSerialization. The binary form writes the version first,
 * then the scalar fields, the answer list and finally the booleans packed into a named flag
 * container. LoadBinarySerialization must read them back in exactly that order.
 */
using WeltaRia.WebCommon;
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    #region ProjectConfigQuestion

    public class ProjectConfigQuestion : WELLERIABinarySerialization
    {
        #region Construction

        /// <summary>
        /// Every constructor runs Initialize first, so a new question has ID -1, BusinessSegment
        /// -1, FreeText type, an empty Display and an empty answer list. DisplayOrder stays 0 and
        /// the three flags stay false by the C# defaults.
        /// </summary>
        public ProjectConfigQuestion()
        {
            this.Initialize();
        }
        public ProjectConfigQuestion(ProjectConfigQuestion questionToClone)
        {
            this.Initialize();

            this.ID = questionToClone.ID;
            this.DisplayOrder = questionToClone.DisplayOrder;
            this.Display = questionToClone.Display;
            this.ReadOnly = questionToClone.ReadOnly;
            this.Required = questionToClone.Required;
            this.Deleted = questionToClone.Deleted;
            this.BusinessSegment = questionToClone.BusinessSegment;
            this.QuestionType = questionToClone.QuestionType;
            // A new list is built, but it holds the same ProjectConfigAnswer objects as the
            // source: editing an answer through either question affects both, while adding or
            // removing answers does not.
            this.AvailableAnswers = new List<ProjectConfigAnswer>(questionToClone.AvailableAnswers);
        }

        #endregion

        #region Serialization

        #region Xml

        public string GetSerialization()
        {
            // This instance is the baseline for writing only non-default values, so changing a
            // default in Initialize changes which elements appear. Loading into a fresh instance
            // still restores the omitted values as defaults.
            ProjectConfigQuestion defaultQuestion = new ProjectConfigQuestion();

            StringBuilder sb = new StringBuilder();

            XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            // display only non-default properties for better readability
            xw.WriteStartElement("ProjectConfigQuestion");
            if (ID != defaultQuestion.ID)
            {
                xw.WriteStartElement("ID");
                xw.WriteString(ID.ToString());
                xw.WriteEndElement();
            }
            if (DisplayOrder != defaultQuestion.DisplayOrder)
            {
                xw.WriteStartElement("DisplayOrder");
                xw.WriteString(DisplayOrder.ToString());
                xw.WriteEndElement();
            }
            if (Display != defaultQuestion.Display)
            {
                xw.WriteStartElement("Display");
                xw.WriteString(Display);
                xw.WriteEndElement();
            }
            if (ReadOnly != defaultQuestion.ReadOnly)
            {
                xw.WriteStartElement("ReadOnly");
                xw.WriteString(ReadOnly.ToString());
                xw.WriteEndElement();
            }
            if (Required != defaultQuestion.Required)
            {
                xw.WriteStartElement("Required");
                xw.WriteString(Required.ToString());
                xw.WriteEndElement();
            }
            if (Deleted != defaultQuestion.Deleted)
            {
                xw.WriteStartElement("Deleted");
                xw.WriteString(Deleted.ToString());
                xw.WriteEndElement();
            }
            if (BusinessSegment != defaultQuestion.BusinessSegment)
            {
                xw.WriteStartElement("BusinessSegment");
                xw.WriteString(BusinessSegment.ToString());
                xw.WriteEndElement();
            }
            if (QuestionType != defaultQuestion.QuestionType)
            {
                xw.WriteStartElement("QuestionType");
                // The enum is stored as its integer value and cast back on load, so renumbering
                // ProjectQuestionType members changes the meaning of stored XML.
                xw.WriteString(Convert.ToInt32(QuestionType).ToString());
                xw.WriteEndElement();
            }
            // An empty answer list writes no element, so loading such XML into an existing
            // instance leaves that instance's answers in place.
            if (AvailableAnswers.Count > 0)
            {
                xw.WriteStartElement("AvailableAnswers");
                foreach (ProjectConfigAnswer paoAnswer in this.AvailableAnswers)
                {
                    xw.WriteStartElement("Answer");
                    // The answer's whole XML document is written as text, so the writer escapes
                    // its markup; the loader recovers it through InnerText and parses it as a
                    // separate document.
                    xw.WriteString(paoAnswer.GetSerialization());
                    xw.WriteEndElement();
                }
                xw.WriteEndElement();
            }
            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return sb.ToString();
        }

        public ProjectConfigQuestion LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Elements are applied in document order onto this instance, and unknown names are
        /// ignored. Properties with no element or empty text keep their current values, so call
        /// this on a new instance for a clean copy. Malformed text makes int.Parse or bool.Parse
        /// throw partway through, with earlier fields already set.
        /// </summary>
        public ProjectConfigQuestion LoadSerialization(System.Xml.XmlNode parentNode)
        {
            foreach (XmlNode childNode in parentNode.ChildNodes)
            {
                if (!String.IsNullOrEmpty(childNode.InnerText))
                {
                    switch (childNode.Name)
                    {
                        case "ID":
                            this.ID = int.Parse(childNode.InnerText);
                            break;
                        case "DisplayOrder":
                            this.DisplayOrder = int.Parse(childNode.InnerText);
                            break;
                        case "Display":
                            this.Display = childNode.InnerText;
                            break;
                        case "ReadOnly":
                            // bool.Parse accepts the True/False text that bool.ToString writes,
                            // ignoring case.
                            this.ReadOnly = bool.Parse(childNode.InnerText);
                            break;
                        case "Required":
                            this.Required = bool.Parse(childNode.InnerText);
                            break;
                        case "Deleted":
                            this.Deleted = bool.Parse(childNode.InnerText);
                            break;
                        case "BusinessSegment":
                            this.BusinessSegment = int.Parse(childNode.InnerText);
                            break;
                        case "QuestionType":
                            // The cast accepts any integer, including one that names no
                            // ProjectQuestionType member.
                            this.QuestionType = (ProjectQuestionType)int.Parse(childNode.InnerText);
                            break;
                        case "AvailableAnswers":
                            this.AvailableAnswers.Clear();
                            foreach (XmlNode answerNode in childNode.ChildNodes)
                            {
                                this.AvailableAnswers.Add(new ProjectConfigAnswer().LoadSerialization(answerNode.InnerText));
                            }
                            break;
                    }
                }
            }
            return this;
        }

        #endregion

        #region Binary

        /// <summary>
        /// This order defines the binary layout: version, ID, DisplayOrder, Display,
        /// BusinessSegment, QuestionType as an int, the answer list, then the flag container.
        /// Adding, removing or reordering a write needs the same change in LoadBinarySerialization
        /// and a new m_iBinarySerializeVersion, because the reader reads by position.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(ID);
            writer.WriteOptimized(DisplayOrder);
            writer.Write(Display);
            writer.WriteOptimized(BusinessSegment);
            writer.WriteOptimized((int)QuestionType);
            writer.Write(AvailableAnswers);
            GetBinarySerializationBitFlags().GetBinarySerialization(writer);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            // The version is read before anything else, and any other value throws, so data
            // written under a different version is never partly loaded.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.ID = reader.ReadOptimizedInt32();
            this.DisplayOrder = reader.ReadOptimizedInt32();
            this.Display = reader.ReadString();
            this.BusinessSegment = reader.ReadOptimizedInt32();
            this.QuestionType = (ProjectQuestionType)reader.ReadOptimizedInt32();
            // This assigns the list returned by the reader, whereas the XML loader clears and
            // refills the existing list.
            this.AvailableAnswers = reader.ReadList<ProjectConfigAnswer>();

            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();
            flags.LoadBinarySerialization(reader);
            ReadBinarySerializationBitFlags(flags);

            // The reader is closed only for a top-level call; a parent reading nested data keeps
            // it open for the fields that follow.
            if (!calledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Packs the three booleans under the keys ReadOnly, Required and Deleted;
        /// ReadBinarySerializationBitFlags must use the same keys.
        /// </summary>
        private FENMEROBitContainerCollection GetBinarySerializationBitFlags()
        {
            FENMEROBitContainerCollection flags = new FENMEROBitContainerCollection();

            flags["ReadOnly"] = this.ReadOnly;
            flags["Required"] = this.Required;
            flags["Deleted"] = this.Deleted;

            return flags;
        }

        private void ReadBinarySerializationBitFlags(FENMEROBitContainerCollection flags)
        {
            this.ReadOnly = flags["ReadOnly"];
            this.Required = flags["Required"];
            this.Deleted = flags["Deleted"];
        }
        #endregion

        #endregion  

        #region Properties

        public int ID { get; set; }
        public int DisplayOrder { get; set; }
        public string Display { get; set; }
        public bool ReadOnly { get; set; }
        public bool Required { get; set; }
        public bool Deleted { get; set; }
        public int BusinessSegment { get; set; }
        public ProjectQuestionType QuestionType { get; set; }
        public List<ProjectConfigAnswer> AvailableAnswers { get; set; }

        #endregion

        #region Private Methods

        private void Initialize()
        {
            Display = String.Empty;
            ID = -1;
            BusinessSegment = -1;
            QuestionType = ProjectQuestionType.FreeText;
            AvailableAnswers = new List<ProjectConfigAnswer>();
        }

        #endregion

        #region Binary Serialization Members

        // Version of the binary serialization format; incompatible data is not deserialized.
        private const short m_iBinarySerializeVersion = 1;

        #endregion
        /// <summary>
        /// ConfiguratorID and Question1 through Question8 are not set by Initialize, copied by the
        /// clone constructor or written by either serializer. They start as Guid.Empty and null and
        /// live only on the in-memory object.
        /// </summary>
        public Guid ConfiguratorID { get; set; }
        public string Question1 { get; set; }
        public string Question2 { get; set; }
        public string Question3 { get; set; }
        public string Question4 { get; set; }
        public string Question5 { get; set; }
        public string Question6 { get; set; }
        public string Question7 { get; set; }
        public string Question8 { get; set; }
    }

    #endregion
}
