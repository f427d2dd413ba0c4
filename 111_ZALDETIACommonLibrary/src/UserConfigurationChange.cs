/*
 * Represents one recorded answer change to a configuration question, keyed by brand and question
 * text, and moves it between memory, XML and a versioned binary stream. Clone copies every
 * property into a fresh instance. The XML writer and reader pair up by element name, so element
 * order does not matter on load. The binary pair relies on a fixed field order behind a leading
 * version number. SortByAllOrders supplies the comparison the list class uses to order changes by
 * change type, then group, then question.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class UserConfigurationChange : WELLERIABinarySerialization
    {
        #region constants

        /// <summary>
        /// Written first in the binary stream and compared on load; a stream carrying any other
        /// number makes LoadBinarySerialization throw before any field is read.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region public properties

        /// <summary>
        /// Value the question had before the user changed it; the list compares an incoming Answer
        /// against this to drop changes that return to the starting value.
        /// </summary>
        public string OriginalAnswer { get; set; }
        public string Question { get; set; }
        public string QuestionGroupName { get; set; }
        public string Answer { get; set; }
        public string ImagePath { get; set; }
        public int QuestionGroupOrder { get; set; }
        public int QuestionOrder { get; set; }
        public int ChangeTypeOrder { get; set; } // This determines where in the list of changes that this change type should appear.
        public int BrandID { get; set; }
        public string Tag { get; set; } // for product selection questions, tags are used to specify what to do with this choice
        public bool IsProductSelection { get; set; }

        #endregion

        #region public methods

        /// <summary>
        /// Copies each of the eleven properties; strings are immutable, so the copy shares no
        /// mutable state with the source and later edits to either object do not affect the other.
        /// </summary>
        public UserConfigurationChange Clone()
        {
            return new UserConfigurationChange()
            {
                Question = this.Question,
                Answer = this.Answer,
                ImagePath = this.ImagePath,
                OriginalAnswer = this.OriginalAnswer,
                QuestionGroupName = this.QuestionGroupName,
                QuestionGroupOrder = this.QuestionGroupOrder,
                QuestionOrder = this.QuestionOrder,
                ChangeTypeOrder = this.ChangeTypeOrder,
                BrandID = this.BrandID,
                Tag = this.Tag,
                IsProductSelection = this.IsProductSelection
            };
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // The writer is disposed at the end of the using block, which flushes it into the
            // builder; sb is read only after that, so the returned XML is complete.
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                GetSerialization(writer);
            }
            return sb.ToString();
        }

        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("UserConfigurationChange");
            // BrandID and the three order numbers are always written, while string properties
            // appear only when set, so a null string round-trips as a missing element and stays
            // null when loaded into a fresh instance.
            writer.WriteElementString("BrandID", this.BrandID.ToString());

            if (this.OriginalAnswer != null)
                writer.WriteElementString("OriginalAnswer", this.OriginalAnswer);

            if (this.Question != null)
            {
                writer.WriteElementString("Question", this.Question);
            }

            if (this.QuestionGroupName != null)
            {
                writer.WriteElementString("QuestionGroupName", this.QuestionGroupName);
            }

            if (this.Answer != null)
            {
                writer.WriteElementString("Answer", this.Answer);
            }

            if (this.ImagePath != null)
            {
                writer.WriteElementString("ImagePath", this.ImagePath);
            }

            // Tag is skipped when empty as well as when null, so an empty Tag comes back as null
            // after a round trip.
            if (!string.IsNullOrEmpty(this.Tag))
                writer.WriteElementString("Tag", this.Tag);

            // Only true is written; a false flag leaves no element, and the reader then keeps
            // whatever value the object already had, which is false on a new instance.
            if (this.IsProductSelection)
                writer.WriteElementString("IsProductSelection", this.IsProductSelection.ToString());

            writer.WriteElementString("ChangeTypeOrder", this.ChangeTypeOrder.ToString());
            writer.WriteElementString("QuestionGroupOrder", this.QuestionGroupOrder.ToString());
            writer.WriteElementString("QuestionOrder", this.QuestionOrder.ToString());

            writer.WriteEndElement();
        }

        public void LoadSerialization(string xml)
        {
            if (!string.IsNullOrEmpty(xml))
            {
                XmlDocument doc = new XmlDocument();
                doc.LoadXml(xml);

                LoadSerialization(doc.DocumentElement);
            }
        }

        /// <summary>
        /// Reads only direct element children of rootNode and matches them by name, so their order
        /// is free and unknown elements are ignored. Nothing is reset first: an absent element
        /// leaves the current value in place, which matters when loading into an instance that
        /// already holds data.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            int temp;

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    switch (childNode.Name)
                    {
                        case "OriginalAnswer":
                            this.OriginalAnswer = childNode.InnerText;
                            break;
                        case "Question":
                            this.Question = childNode.InnerText;
                            break;
                        case "QuestionGroupName":
                            this.QuestionGroupName = childNode.InnerText;
                            break;
                        case "Answer":
                            this.Answer = childNode.InnerText;
                            break;
                        case "ImagePath":
                            this.ImagePath = childNode.InnerText;
                            break;
                        case "ChangeTypeOrder":
                            // Unparsable integers are skipped and the previous value is kept; for
                            // example, text "abc" for ChangeTypeOrder leaves it at 0 on a new
                            // object.
                            if (int.TryParse(childNode.InnerText, out temp))
                            {
                                this.ChangeTypeOrder = temp;
                            }
                            break;
                        case "QuestionGroupOrder":
                            if (int.TryParse(childNode.InnerText, out temp))
                            {
                                this.QuestionGroupOrder = temp;
                            }
                            break;
                        case "QuestionOrder":
                            if (int.TryParse(childNode.InnerText, out temp))
                            {
                                this.QuestionOrder = temp;
                            }
                            break;
                        case "BrandID":
                            if (int.TryParse(childNode.InnerText, out temp))
                            {
                                this.BrandID = temp;
                            }
                            break;

                        case "Tag":
                            this.Tag = childNode.InnerText;
                            break;

                        case "IsProductSelection":
                            // Unlike the integer cases, bool.Parse throws a FormatException on
                            // text other than True or False in any case, ending the whole load.
                            this.IsProductSelection = bool.Parse(childNode.InnerText);
                            break;
                    }
                }
            }
        }

        #endregion

        #region protected methods

        /// <summary>
        /// Fields go out in a fixed order after the version, and LoadBinarySerialization reads them
        /// back by position, so both methods must change together when a field is added or moved.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            //Always write Version as the first data item to help with version mismatch
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.WriteOptimized(this.OriginalAnswer);
            writer.WriteOptimized(this.Question);
            writer.WriteOptimized(this.Answer);
            writer.WriteOptimized(this.ImagePath);
            writer.WriteOptimized(this.ChangeTypeOrder);
            writer.WriteOptimized(this.QuestionGroupOrder);
            writer.WriteOptimized(this.QuestionOrder);
            writer.WriteOptimized(this.QuestionGroupName);
            writer.WriteOptimized(this.BrandID);
            writer.WriteOptimized(this.Tag);
            writer.Write(this.IsProductSelection);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            this.OriginalAnswer = reader.ReadOptimizedString();
            this.Question = reader.ReadOptimizedString();
            this.Answer = reader.ReadOptimizedString();
            this.ImagePath = reader.ReadOptimizedString();
            this.ChangeTypeOrder = reader.ReadOptimizedInt32();
            this.QuestionGroupOrder = reader.ReadOptimizedInt32();
            this.QuestionOrder = reader.ReadOptimizedInt32();
            this.QuestionGroupName = reader.ReadOptimizedString();
            this.BrandID = reader.ReadOptimizedInt32();
            this.Tag = reader.ReadString();
            this.IsProductSelection = reader.ReadBoolean();

            // Only the outermost call closes the reader; a parent reading this object as part of a
            // larger stream passes true and keeps the reader open for its remaining data.
            if (!calledFromParent)
            {
                reader.Close();
            }
        }

        #endregion

        #region public static methods

        /// <summary>
        /// Sorts ascending by ChangeTypeOrder, then QuestionGroupOrder, then QuestionOrder, falling
        /// through only on ties. Example: (1, 2, 5) against (1, 1, 9) ties on the first key, then 2
        /// against 1 gives a positive result, so the second change sorts first whatever its
        /// QuestionOrder.
        /// </summary>
        public static int SortByAllOrders(UserConfigurationChange userChange1, UserConfigurationChange userChange2)
        {
            int i = 0;
            i = userChange1.ChangeTypeOrder.CompareTo(userChange2.ChangeTypeOrder);
            if (i == 0)
            {
                i = userChange1.QuestionGroupOrder.CompareTo(userChange2.QuestionGroupOrder);
                if (i == 0)
                {
                    i = userChange1.QuestionOrder.CompareTo(userChange2.QuestionOrder);
                }
            }
            return i;
        }
        #endregion
    }
}
