/*
 * Records one question-and-answer difference: the question and its group, the previous and the
 * current answer, each with a display name and an optional ID, the question type and the window
 * set. Equality and hashing give it value semantics. It is written as an XML element by
 * GetSerialization and LoadSerialization, and in binary through WELLERIABinarySerialization. The
 * three forms are independent, so a new property must be added to each form that should carry it.
 */
using WeltaRia.WebCommon;
using System;
using System.Linq;
using System.Text;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class PKTestingQAError : WELLERIABinarySerialization
    {
        private const Int16 m_iBinarySerializeVersion = 1;

        public PKTestingQAError()
        {
        }
        /// <summary>
        /// Parameters come in a different order from the properties: answer names before answer
        /// IDs, and the question ID after the question display name.
        /// </summary>
        public PKTestingQAError(PKTestingQAErrorTypes errorType, string previousAnswerDisplayName, string answerDisplayName, Guid? previousAnswerID, Guid? answerID, string questionDisplayName, Guid questionID, string questionGroupDisplayName, Int32 questionType, Guid windowSetID)
        {
            this.ErrorType = errorType;
            this.PreviousAnswerDisplayName = previousAnswerDisplayName;
            this.AnswerDisplayName = answerDisplayName;
            this.PreviousAnswerID = previousAnswerID;
            this.AnswerID = answerID;
            this.QuestionDisplayName = questionDisplayName;
            this.QuestionID = questionID;
            this.QuestionGroupDisplayName = questionGroupDisplayName;
            this.QuestionType = questionType;
            this.WindowSetID = windowSetID;
        }


        public PKTestingQAErrorTypes ErrorType { get; set; }

        public string PreviousAnswerDisplayName { get; set; }

        public Guid? PreviousAnswerID { get; set; }

        public string AnswerDisplayName { get; set; }

        public Guid? AnswerID { get; set; }

        public string QuestionDisplayName { get; set; }

        public Guid QuestionID { get; set; }

        public string QuestionGroupDisplayName { get; set; }

        public Int32 QuestionType { get; set; }

        public Guid WindowSetID { get; set; }

        /// <summary>
        /// Builds a key from the display names, ErrorType, QuestionType and WindowSetID, skipping
        /// null or empty strings, and hashes it. AnswerID, PreviousAnswerID and QuestionID are left
        /// out, matching Equals, so two errors with the same names but different IDs hash and
        /// compare as equal.
        /// </summary>
        public override int GetHashCode()
        {
            StringBuilder sb = new StringBuilder();
            String delmiter = "@#$";
            if (!String.IsNullOrEmpty(this.PreviousAnswerDisplayName))
                sb.Append(this.PreviousAnswerDisplayName + delmiter);
            if (!String.IsNullOrEmpty(this.AnswerDisplayName))
                sb.Append(this.AnswerDisplayName + delmiter);
            sb.Append(this.ErrorType.ToString() + delmiter);
            if (!String.IsNullOrEmpty(this.QuestionDisplayName))
                sb.Append(this.QuestionDisplayName + delmiter);
            if (!String.IsNullOrEmpty(this.QuestionGroupDisplayName))
                sb.Append(this.QuestionGroupDisplayName + delmiter);
            sb.Append(this.QuestionType.ToString() + delmiter);
            sb.Append(this.WindowSetID.ToString());

            return sb.ToString().GetHashCode();

        }

        public override bool Equals(object obj)
        {
            var errorObject = obj as PKTestingQAError;
            if (errorObject != null)
            {
                // Compares the same seven properties the hash uses, strings with == so the match
                // is ordinal and case-sensitive; a null or non-PKTestingQAError argument gives
                // false.
                if (this.AnswerDisplayName == errorObject.AnswerDisplayName
                    && this.ErrorType == errorObject.ErrorType
                    && this.PreviousAnswerDisplayName == errorObject.PreviousAnswerDisplayName
                    && this.QuestionDisplayName == errorObject.QuestionDisplayName
                    && this.QuestionGroupDisplayName == errorObject.QuestionGroupDisplayName
                    && this.QuestionType == errorObject.QuestionType
                    && this.WindowSetID == errorObject.WindowSetID)
                    return true;
                else
                    return false;
            }
            else return false;
        }

        /// <summary>
        /// Writes one PKTestingQAError element into the caller's writer and does not close it. A
        /// child appears only for a property that differs from a new instance, so null strings and
        /// IDs, Guid.Empty, a zero QuestionType and the default ErrorType are omitted.
        /// </summary>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("PKTestingQAError");
            // A fresh instance supplies each default to compare against. ErrorType is written as
            // its number through Convert.ToByte, so its value must lie between 0 and 255.
            PKTestingQAError defaultPKTestingQAError = new PKTestingQAError();

            // <PKTestingQAError>
            if (this.ErrorType != defaultPKTestingQAError.ErrorType)
                myXmlTextWriter.WriteElementString("ErrorType", Convert.ToByte(this.ErrorType).ToString(System.Globalization.CultureInfo.InvariantCulture));

            // An empty string differs from null, so it is written as an empty element and loads
            // back as empty, while null is omitted entirely.
            if (this.PreviousAnswerDisplayName != defaultPKTestingQAError.PreviousAnswerDisplayName)
                myXmlTextWriter.WriteElementString("PreviousAnswerDisplayName", this.PreviousAnswerDisplayName);

            // .Value is reached only when the ID is not null, because the default it is compared
            // against is null.
            if (this.PreviousAnswerID != defaultPKTestingQAError.PreviousAnswerID)
                myXmlTextWriter.WriteElementString("PreviousAnswerID", this.PreviousAnswerID.Value.ToString());

            if (this.AnswerDisplayName != defaultPKTestingQAError.AnswerDisplayName)
                myXmlTextWriter.WriteElementString("AnswerDisplayName", this.AnswerDisplayName);

            if (this.AnswerID != defaultPKTestingQAError.AnswerID)
                myXmlTextWriter.WriteElementString("AnswerID", this.AnswerID.Value.ToString());

            if (this.QuestionDisplayName != defaultPKTestingQAError.QuestionDisplayName)
                myXmlTextWriter.WriteElementString("QuestionDisplayName", this.QuestionDisplayName);

            if (this.QuestionID != defaultPKTestingQAError.QuestionID)
                myXmlTextWriter.WriteElementString("QuestionID", this.QuestionID.ToString());

            if (this.QuestionGroupDisplayName != defaultPKTestingQAError.QuestionGroupDisplayName)
                myXmlTextWriter.WriteElementString("QuestionGroupDisplayName", this.QuestionGroupDisplayName);

            if (this.QuestionType != defaultPKTestingQAError.QuestionType)
                myXmlTextWriter.WriteElementString("QuestionType", this.QuestionType.ToString(CultureInfo.InvariantCulture));

            if (this.WindowSetID != defaultPKTestingQAError.WindowSetID)
                myXmlTextWriter.WriteElementString("WindowSetID", this.WindowSetID.ToString());

            myXmlTextWriter.WriteEndElement();  // </PKTestingQAError>

        }

        /// <summary>
        /// Fills properties from the children of a PKTestingQAError element; rootNode must not be
        /// null. Missing children leave properties as they are, so only a new instance gets exact
        /// defaults back. Unknown or non-element children are ignored.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType != XmlNodeType.Element)
                    continue;
                switch (childNode.Name)
                {
                    case "ErrorType":
                        // Reads the number written by GetSerialization; text outside 0 to 255 or
                        // not numeric throws, and the byte is cast to the enum without checking
                        // that it names a member.
                        this.ErrorType = (PKTestingQAErrorTypes)byte.Parse(childNode.InnerText, CultureInfo.InvariantCulture);
                        break;

                    case "PreviousAnswerDisplayName":
                        this.PreviousAnswerDisplayName = childNode.InnerText;
                        break;

                    case "PreviousAnswerID":
                        // Guid.Parse throws FormatException on text that is not a GUID, ending the
                        // load with earlier properties already set.
                        this.PreviousAnswerID = Guid.Parse(childNode.InnerText);
                        break;

                    case "AnswerDisplayName":
                        this.AnswerDisplayName = childNode.InnerText;
                        break;

                    case "AnswerID":
                        this.AnswerID = Guid.Parse(childNode.InnerText);
                        break;

                    case "QuestionDisplayName":
                        this.QuestionDisplayName = childNode.InnerText;
                        break;

                    case "QuestionID":
                        this.QuestionID = Guid.Parse(childNode.InnerText);
                        break;

                    case "QuestionGroupDisplayName":
                        this.QuestionGroupDisplayName = childNode.InnerText;
                        break;

                    case "QuestionType":
                        this.QuestionType = int.Parse(childNode.InnerText, CultureInfo.InvariantCulture);
                        break;

                    case "WindowSetID":
                        this.WindowSetID = Guid.Parse(childNode.InnerText);
                        break;
                }
            }
        }

        #region WeltaRia.WebCommon.WELLERIABinarySerialization Members

        /// <summary>
        /// Writes a fixed sequence that LoadBinarySerialization reads back in the same order:
        /// version, AnswerDisplayName, AnswerID, ErrorType, PreviousAnswerDisplayName,
        /// PreviousAnswerID, then the question names, QuestionID, QuestionType and WindowSetID.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(this.AnswerDisplayName);

            // A nullable ID is stored as a boolean presence flag, followed by the Guid only when
            // the flag is true; the reader checks the flag before reading a Guid.
            if (this.AnswerID == null)
            {
                writer.Write(false);
            }
            else
            {
                writer.Write(true);
                writer.Write(this.AnswerID.Value);
            }

            // ErrorType goes in as a full int here, so unlike the XML form its binary form has no
            // 0 to 255 limit.
            writer.WriteOptimized((int)this.ErrorType);

            writer.Write(this.PreviousAnswerDisplayName);

            if (this.PreviousAnswerID == null)
            {
                writer.Write(false);
            }
            else
            {
                writer.Write(true);
                writer.Write(this.PreviousAnswerID.Value);
            }

            writer.Write(this.QuestionDisplayName);
            writer.Write(this.QuestionGroupDisplayName);
            writer.Write(this.QuestionID);
            writer.WriteOptimized(this.QuestionType);
            writer.Write(this.WindowSetID);

            return (SerializationWriter.ReturnData(writer, CalledFromParent));
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A stored version other than 1 throws before any property changes.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.AnswerDisplayName = reader.ReadString();

            if (reader.ReadBoolean() == false)
            {
                this.AnswerID = null;
            }
            else
            {
                this.AnswerID = reader.ReadGuid();
            }

            this.ErrorType = (PKTestingQAErrorTypes)reader.ReadOptimizedInt32();

            this.PreviousAnswerDisplayName = reader.ReadString();

            if (reader.ReadBoolean() == false)
            {
                this.PreviousAnswerID = null;
            }
            else
            {
                this.PreviousAnswerID = reader.ReadGuid();
            }

            this.QuestionDisplayName = reader.ReadString();
            this.QuestionGroupDisplayName = reader.ReadString();
            this.QuestionID = reader.ReadGuid();
            this.QuestionType = reader.ReadOptimizedInt32();
            this.WindowSetID = reader.ReadGuid();

            // Closed only when this object is loaded on its own rather than as part of a parent.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion
    }
}
