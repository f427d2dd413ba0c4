/*
 * Holds user configuration changes in which each brand and question pair, plus the tag for
 * product-selection answers, appears at most once when items arrive through AddOrUpdateItem.
 * Incoming changes are cloned before being stored. Updates overwrite only Answer and ImagePath,
 * and a change whose answer returns to the stored original is dropped. The list also carries a
 * SupportedWorkflows value set at construction and restored by both load paths. The XML form nests
 * each item's own XML inside a UserConfigurationChanges element.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class UserConfigurationChangeList : WELLERIABinarySerializationList<UserConfigurationChange>
    {
        #region constants

        private const Int16 m_iBinarySerializeVersion = 1;

        #endregion

        #region Constructors

        public UserConfigurationChangeList()
            : this(UserConfigurationChangeWorkflows.None)
        {
        }

        public UserConfigurationChangeList(UserConfigurationChangeWorkflows supportedWorkflows)
        {
            this.SupportedWorkflows = supportedWorkflows;
        }

        #endregion

        #region Public properties

        /// <summary>
        /// The private setter means only the constructor and the two load paths change this; Clear
        /// leaves it as it is.
        /// </summary>
        public UserConfigurationChangeWorkflows SupportedWorkflows { get; private set; }

        #endregion

        #region Public methods

        /// <summary>
        /// With no brandFilter every item is copied; with a value, only items whose BrandID matches
        /// are copied. For example, filter 3 on items of brands 3, 5, 3 yields two copies.
        /// SupportedWorkflows is carried over either way.
        /// </summary>
        public UserConfigurationChangeList Clone(int? brandFilter = null)
        {
            UserConfigurationChangeList list = new UserConfigurationChangeList(this.SupportedWorkflows);
            foreach (UserConfigurationChange userChange in this)
            {
                if (!brandFilter.HasValue || userChange.BrandID == brandFilter.Value)
                    list.Add(userChange.Clone());
            }
            return list;
        }

        /// <summary>
        /// A null or empty argument leaves the list and its order untouched. Otherwise each
        /// incoming change goes through AddOrUpdateItem, and the list is sorted once at the end by
        /// SortByAllOrders, because new items are appended at the tail.
        /// </summary>
        public void MergeWith(UserConfigurationChangeList userChanges, bool validateOriginalAnswer = true)
        {
            if (userChanges != null && userChanges.Count > 0)
            {
                foreach (UserConfigurationChange userChange in userChanges)
                {
                    AddOrUpdateItem(userChange, validateOriginalAnswer);
                }
                this.Sort(UserConfigurationChange.SortByAllOrders);
            }
        }

        /// <summary>
        /// Builds a change from the separate values, with helpImage becoming ImagePath, and applies
        /// it under the same matching rules as the object overload.
        /// </summary>
        public void AddOrUpdateItem(int brandID, string originalAnswer, string answer, string question,
            string questionGroupName, string helpImage, int changeTypeOrder, int questionGroupOrder, int questionOrder, string tag, bool isProductSelection, bool validateOriginalAnswer = true)
        {
            UserConfigurationChange userConfigurationChange = new UserConfigurationChange()
            {
                Question = question,
                Answer = answer,
                ImagePath = helpImage,
                OriginalAnswer = originalAnswer,
                QuestionGroupName = questionGroupName,
                QuestionGroupOrder = questionGroupOrder,
                QuestionOrder = questionOrder,
                ChangeTypeOrder = changeTypeOrder,
                BrandID = brandID,
                Tag = tag,
                IsProductSelection = isProductSelection,
            };

            AddOrUpdateItem(userConfigurationChange, validateOriginalAnswer);
        }

        public void AddOrUpdateItem(UserConfigurationChange userConfigurationChange, bool validateOriginalAnswer = true)
        {
            // Product-selection changes also match on Tag, so one question can hold several
            // entries that differ by tag. Other changes match on brand and question alone. Neither
            // predicate checks the stored item's own IsProductSelection flag.
            if( userConfigurationChange.IsProductSelection )
            {
                int iIndex = this.FindIndex(gcqd => gcqd.BrandID == userConfigurationChange.BrandID && gcqd.Question == userConfigurationChange.Question
                    && gcqd.Tag == userConfigurationChange.Tag);

                // With no match a clone is appended, so the caller's object never sits in the
                // list. The appended item is kept even if its Answer equals its OriginalAnswer.
                if (iIndex < 0)
                {
                    UserConfigurationChange clone = userConfigurationChange.Clone();
                    this.Add(clone);
                    return;
                }

                UserConfigurationChange userConfigChange = this[iIndex];

                // With validation on, a change that sets the answer back to the stored
                // OriginalAnswer removes the entry, since the question is at its starting value
                // again. Example: stored OriginalAnswer "Red" and Answer "Blue"; an incoming "Red"
                // removes it, while "Green" replaces Answer and ImagePath and keeps OriginalAnswer
                // and the order fields.
                if (!validateOriginalAnswer || userConfigChange.OriginalAnswer != userConfigurationChange.Answer)
                {
                    userConfigChange.Answer = userConfigurationChange.Answer;
                    userConfigChange.ImagePath = userConfigurationChange.ImagePath;
                }
                else
                    this.RemoveAt(iIndex);
            }
            else
            {
                // Same add, update or remove rules as the product-selection branch, but matched
                // without Tag.
                int iIndex = this.FindIndex(gcqd => gcqd.BrandID == userConfigurationChange.BrandID && gcqd.Question == userConfigurationChange.Question);

                if (iIndex < 0)
                {
                    UserConfigurationChange clone = userConfigurationChange.Clone();
                    this.Add(clone);
                    return;
                }

                UserConfigurationChange userConfigChange = this[iIndex];

                if (!validateOriginalAnswer || userConfigChange.OriginalAnswer != userConfigurationChange.Answer)
                {
                    userConfigChange.Answer = userConfigurationChange.Answer;
                    userConfigChange.ImagePath = userConfigurationChange.ImagePath;
                }
                else
                    this.RemoveAt(iIndex);
            }
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                GetSerialization(writer);
            }
            return sb.ToString();
        }

        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("UserConfigurationChangeList");
            
            // The enum is written as its integer value; Enum.TryParse on the reading side accepts
            // numeric text, so the value round-trips.
            writer.WriteElementString("SupportedWorkflows", Convert.ToInt32(this.SupportedWorkflows).ToString());

            // The wrapper element is left out for an empty list, and the reader then finds no
            // items.
            if (this.Count > 0)
            {
                writer.WriteStartElement("UserConfigurationChanges");
                foreach (UserConfigurationChange userChange in this)
                    userChange.GetSerialization(writer);

                writer.WriteEndElement();
            }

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
        /// Clears existing items first, so the loaded XML replaces the contents. SupportedWorkflows
        /// keeps its current value unless a parsable element is present.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;

            this.Clear();

            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                if (childNode.NodeType == XmlNodeType.Element)
                {
                    switch (childNode.Name)
                    {
                        case "SupportedWorkflows":
                            UserConfigurationChangeWorkflows outVal;
                            if (Enum.TryParse(childNode.InnerText, out outVal))
                                this.SupportedWorkflows = outVal;
                            break;
                        case "UserConfigurationChanges":
                            // Each child of the wrapper becomes a new change and is added directly
                            // rather than through AddOrUpdateItem, so duplicates in the XML are
                            // kept and no sort is applied.
                            foreach (XmlNode userChangeNode in childNode.ChildNodes)
                            {
                                UserConfigurationChange userChange = new UserConfigurationChange();
                                userChange.LoadSerialization(userChangeNode);
                                this.Add(userChange);
                            }
                            break;
                    }
                }
            }
        }

        #endregion

        #region Protected methods

        protected override Int16 BinarySerializeVersion
        {
            get
            {
                return m_iBinarySerializeVersion;
            }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(UserConfigurationChange); }
        }
        
        /// <summary>
        /// The base class writes its part first, with calledFromParent true so the stream stays
        /// open. This class's version and SupportedWorkflows follow, and LoadBinarySerialization
        /// reads them in that same order after its own base call.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool calledFromParent)
        {
            base.GetBinarySerialization(writer, true);

            //Always write Version as the first data item to help with version mismatch
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteObject(this.SupportedWorkflows);

            return SerializationWriter.ReturnData(writer, calledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool calledFromParent)
        {
            base.LoadBinarySerialization(reader, true);

            Int16 version = reader.ReadOptimizedInt16();
            if (version != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            // The cast unboxes the value that WriteObject stored at this position.
            this.SupportedWorkflows = (UserConfigurationChangeWorkflows)reader.ReadObject();

            if (!calledFromParent)
            {
                reader.Close();
            }
        }

        #endregion
    }
}
