using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using System.IO;
using System.Collections.Generic;
using System.Data.Common;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// The three lists are parallel: entry i in each belongs to the same question.
    /// </summary>
    public class NomenclaturePKTestResultData : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first in the binary form; LoadBinarySerialization rejects any other value, so
        /// change it only together with the field layout.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public List<string> Questions { get; set; }
        public List<string> NomenclatureAnswers { get; set; }
        public List<string> NomenclatureAnswerVersion { get; set; }

        public NomenclaturePKTestResultData()
        {
            this.Questions = new List<string>();
            this.NomenclatureAnswers = new List<string>();
            this.NomenclatureAnswerVersion = new List<string>();
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(writer);
                writer.Flush();
                writer.Close();
            }

            return sb.ToString();
        }

        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("NomenclaturePKTestResultData");
            // Empty lists write no element, and loading then gives an empty list.
            if (this.Questions.Count > 0)
            {
                writer.WriteStartElement("Questions");
                for (int i = 0; i < this.Questions.Count; i++)
                {
                    writer.WriteStartElement("QuestionName");
                    writer.WriteString(this.Questions[i]);
                    writer.WriteEndElement(); //end QuestionName element
                }
                writer.WriteEndElement(); //end Questions element
            }
            if (this.NomenclatureAnswers.Count > 0)
            {
                writer.WriteStartElement("NomenclatureAnswers");
                for (int i = 0; i < this.NomenclatureAnswers.Count; i++)
                {
                    writer.WriteStartElement("NomenclatureAnswerValue");

                    if (this.NomenclatureAnswers[i] == null)
                    {
                        // XML text cannot be null, so a null answer is written as the marker
                        // "//null"; a real answer equal to that text would load back as null.
                        writer.WriteString("//null");//can't do null, as xml element can not be null, so we use //null as a placeholder for null.
                    }
                    else
                    {
                        writer.WriteString(this.NomenclatureAnswers[i]);
                    }

                    writer.WriteEndElement(); //end NomenclatureAnswerValue element
                }
                writer.WriteEndElement(); //end NomenclatureAnswers element
            }

            if (this.NomenclatureAnswerVersion.Count > 0)
            {
                writer.WriteStartElement("NomenclatureAnswerVersion");
                for (int i = 0; i < this.NomenclatureAnswerVersion.Count; i++)
                {
                    writer.WriteStartElement("NomenclatureAnswerVersionValue");
                    writer.WriteString(this.NomenclatureAnswerVersion[i]);
                    writer.WriteEndElement(); //end NomenclatureAnswerVersionValue element
                }
                writer.WriteEndElement(); //end NomenclatureAnswerVersion element
            }

            writer.WriteEndElement(); //end NomenclaturePKTestResultData element
        }

        public void LoadSerialization(string serializedObject)
        {
            System.Xml.XmlDocument xmlDocParameters = new System.Xml.XmlDocument();
            xmlDocParameters.LoadXml(serializedObject);
            LoadSerialization(xmlDocParameters.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // Existing contents are always replaced, even when an element is missing.
            this.Questions = new List<string>();
            this.NomenclatureAnswers = new List<string>();
            this.NomenclatureAnswerVersion = new List<string>();

            //Get the XML node containing the questions
            XmlNode questionsNode = rootNode.SelectSingleNode("Questions");

            if (questionsNode != null)
            {
                //Iterate through each question and add it to the collection
                foreach (XmlNode childNode in questionsNode)
                {
                    this.Questions.Add(childNode.InnerText);
                }
            }


            //Get the XML node containing the answers
            XmlNode answersNode = rootNode.SelectSingleNode("NomenclatureAnswers");

            if (answersNode != null)
            {
                //Iterate through each answer and add it to the collection
                foreach (XmlNode childNode in answersNode)
                {
                    if (childNode.InnerText == "//null")
                    {
                        this.NomenclatureAnswers.Add(null);
                    }
                    else
                    {
                        this.NomenclatureAnswers.Add(childNode.InnerText);
                    }
                }
            }

            //Get the XML node containing the nomenclature answer versions
            XmlNode nomenclatureAnswerVersionNode = rootNode.SelectSingleNode("NomenclatureAnswerVersion");

            if (nomenclatureAnswerVersionNode != null)
            {
                //Iterate through each answer and add it to the collection
                foreach (XmlNode childNode in nomenclatureAnswerVersionNode)
                {
                    this.NomenclatureAnswerVersion.Add(childNode.InnerText);
                }
            }
        }

        /// <summary>
        /// Gets the number of mapped answers, that is the number of answers where the answer is Not null.
        /// An answer will not be null, if the nomenclature Product Knowledge Test was in a version 
        /// different from the target expression version
        /// </summary>
        /// <returns></returns>
        public int GetNumberOfMappedAnswers()
        {
            int count = 0;
            foreach (string answer in this.NomenclatureAnswers)
            {
                if (answer != null)
                    count++;
            }
            return count;
        }

        /// <summary>
        /// Gets the number of mapped answers, that is the number of answers where the answer is Not null.
        /// An answer will not be null, if the nomenclature Product Knowledge Test was in a version 
        /// different from the target expression version
        /// </summary>
        /// <returns></returns>
        public int GetNumberOfMappedAnswers(string nomenclatureVersion)
        {
            int count = 0;
            for (int i = 0; i < this.NomenclatureAnswers.Count; i++)
            {
                // This assumes NomenclatureAnswerVersion has at least as many entries as
                // NomenclatureAnswers; a shorter list throws ArgumentOutOfRangeException.
                if (this.NomenclatureAnswers[i] != null && this.NomenclatureAnswerVersion[i] == nomenclatureVersion)
                    count++;
            }
            return count;
        }

        public void GetVersionSpecificMappedData(string nomenclatureVersion, out List<string> slAnswers, out List<string> slQuestions)
        {
            slAnswers = new List<string>();
            slQuestions = new List<string>();
            for (int i = 0; i < this.NomenclatureAnswers.Count; i++)
            {
                if (this.NomenclatureAnswers[i] != null && this.NomenclatureAnswerVersion[i] == nomenclatureVersion)
                {
                    // Questions must also line up index for index with the answers.
                    slQuestions.Add(this.Questions[i]);
                    slAnswers.Add(this.NomenclatureAnswers[i]);
                }
            }
        }

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            // The binary read order must match this write order: Questions, answers, then
            // versions.
            BaseSerializationHelper.GetBinarySerialization(writer, Questions);
            BaseSerializationHelper.GetBinarySerialization(writer, NomenclatureAnswers);
            BaseSerializationHelper.GetBinarySerialization(writer, NomenclatureAnswerVersion);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.Questions = BaseSerializationHelper.LoadBinarySerialization(reader);
            this.NomenclatureAnswers = BaseSerializationHelper.LoadBinarySerialization(reader);
            this.NomenclatureAnswerVersion = BaseSerializationHelper.LoadBinarySerialization(reader);

            // Only the top-level call closes the reader, because a parent that is still reading
            // shares it.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}
