/*
 * Stores a product list selection and moves it to and from XML and a versioned binary stream. The
 * selection is the list and tile backend names, the tile display name, a brand ID, search text and
 * a set of chosen question/answer pairs. XML writing emits one child element per field. XML
 * loading matches child elements by name, so unknown elements are skipped and missing ones leave
 * current values untouched. The binary form writes a version, the fields in a fixed order, then an
 * answer count, and the reader must consume exactly that order; each ProductListSelectedAnswer
 * carries its own version inside the same stream.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.IO;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace WeltaRia
{
    public class ProductListSelectionParameters //PRO-11390
    {
        public string ProductListBackendName { get; set; }
        public string ProductListTileBackendName { get; set; }
        public string ProductListTileDisplayName { get; set; }
        public int ProductListTileBrandID { get; set; }
        public string ProductListSearchText { get; set; } 
        /// <summary>
        /// True only when both backend names are null or empty and there are no selected answers;
        /// the display name, brand ID and search text play no part.
        /// </summary>
        public bool IsEmpty
        { 
            get 
            {
                return string.IsNullOrEmpty(ProductListBackendName) &&
                    string.IsNullOrEmpty(ProductListTileBackendName) &&                    
                    (SelectedAnswers == null || SelectedAnswers.Count == 0);
            } 
        }
        /// <summary>
        /// Not simply the inverse of IsEmpty: with ProductListBackendName "A" and no tile name,
        /// IsEmpty is false yet this is true, because either missing name counts.
        /// </summary>
        public bool IsMissingRequiredData
        {
            get
            {
                return string.IsNullOrEmpty(ProductListBackendName) ||
                    string.IsNullOrEmpty(ProductListTileBackendName);
            }
        }
        public IReadOnlyList<ProductListSelectedAnswer> SelectedAnswers { get; set; }
        /// <summary>
        /// Writes the fields as children of whatever element the caller has open. The
        /// SelectedAnswers wrapper is written only when the list has items, so after loading an
        /// empty list cannot be told apart from a missing one.
        /// </summary>
        public void GetSerialization(PKSerializationParams serParams, System.Xml.XmlWriter writer)
        {
            writer.WriteNodeValueAttr("ProductListBackendName", ProductListBackendName, true);
            writer.WriteNodeValueAttr("ProductListTileBackendName", ProductListTileBackendName, true);
            writer.WriteNodeValueAttr("ProductListTileDisplayName", ProductListTileDisplayName, true);
            writer.WriteNodeValueAttr("ProductListTileBrandID", ProductListTileBrandID, true);
            writer.WriteNodeValueAttr("ProductListSearchText", ProductListSearchText, true);

            if (SelectedAnswers != null && SelectedAnswers.Count > 0)
            {
                writer.WriteStartElement("SelectedAnswers");
                foreach (var oSelectedAnswer in SelectedAnswers)
                {
                    writer.WriteStartElement("SelectedAnswer");
                    oSelectedAnswer.GetSerialization(writer);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement(); //SelectedAnswers
            }
        }
        /// <summary>
        /// Reads only element children of rootNode. A SelectedAnswers element replaces the list
        /// with a read-only list, possibly empty, built from its direct SelectedAnswer children.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "ProductListBackendName":
                            ProductListBackendName = node.GetValueAttrValue<string>(null);
                            break;
                        case "ProductListTileBackendName":
                            ProductListTileBackendName = node.GetValueAttrValue<string>(null);
                            break;
                        case "ProductListTileDisplayName":
                            ProductListTileDisplayName = node.GetValueAttrValue<string>(null);
                            break;
                        case "ProductListTileBrandID":
                            ProductListTileBrandID = node.GetValueAttrValue<int>(0);
                            break;
                        case "ProductListSearchText":
                            ProductListSearchText = node.GetValueAttrValue<string>(null);
                            break;
                        case "SelectedAnswers":
                            List<ProductListSelectedAnswer> selectedAnswers = new List<ProductListSelectedAnswer>();
                            foreach (XmlNode selectedAnswerNode in node.SelectNodes("SelectedAnswer"))
                            {
                                var selectedAnswer = new ProductListSelectedAnswer();
                                selectedAnswer.LoadSerialization(selectedAnswerNode);
                                selectedAnswers.Add(selectedAnswer);
                            }
                            SelectedAnswers = selectedAnswers.AsReadOnly();
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Wraps the fields in a ProductListSelections root element, which matches
        /// LoadSerialization(string) because that method reads the children of the document
        /// element.
        /// </summary>
        public string GetSerialization(PKSerializationParams serParams)
        {
            var result = new StringBuilder();
            using(var writer = XmlWriter.Create(result, XmlSettingHelper.GetSettings()))
            {
                writer.WriteStartElement("ProductListSelections");
                GetSerialization(serParams, writer);
                writer.WriteEndElement();
            }
            return result.ToString();
        }
        /// <summary>
        /// XmlDocument.LoadXml throws on malformed text; fields are read only when a document
        /// element exists.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            if (null != doc.DocumentElement)
            {
                LoadSerialization(doc.DocumentElement);
            }
        }


        /// <summary>
        /// Readers reject any stream whose version is above this value, throwing a version-mismatch
        /// exception.
        /// </summary>
        protected const short _binarySerializeVersion = 1;
        public void GetBinarySerialization(SerializationWriter writer)
        {
            short version = _binarySerializeVersion;
            writer.WriteOptimized(version);
            writer.Write(ProductListBackendName);
            writer.Write(ProductListTileBackendName);
            writer.Write(ProductListTileDisplayName);
            writer.WriteOptimized(ProductListTileBrandID);
            writer.Write(ProductListSearchText);

            // Unlike the XML form, this keeps null and empty apart: -1 marks a null list and 0 an
            // empty one, which LoadBinarySerialization maps back to null and an empty read-only
            // list.
            if(SelectedAnswers != null)
            {
                writer.WriteOptimized(SelectedAnswers.Count);
                foreach (var selectedAnswer in SelectedAnswers)
                    selectedAnswer.GetBinarySerialization(writer);
            }
            else
                writer.WriteOptimized((int)-1);
        }

        /// <summary>
        /// Reads in exactly the order GetBinarySerialization writes: the version, three strings,
        /// the brand ID, the search text, then the answer count. Any version up to the current one
        /// is read with this same layout.
        /// </summary>
        public void LoadBinarySerialization(SerializationReader reader)
        {
            short version = reader.ReadOptimizedInt16();
            if (version > _binarySerializeVersion)
                throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());

            ProductListBackendName = reader.ReadString();
            ProductListTileBackendName = reader.ReadString();
            ProductListTileDisplayName = reader.ReadString();
            ProductListTileBrandID = reader.ReadOptimizedInt32();
            ProductListSearchText = reader.ReadString();

            // Cleared first, so a negative count leaves the list null instead of keeping earlier
            // answers.
            SelectedAnswers = null;
            int nSelectedAnswerCount = reader.ReadOptimizedInt32();
            if (nSelectedAnswerCount >= 0)
            {
                // The count sets the initial capacity; each answer then reads its own version and
                // names from the same stream.
                var selectedAnswers = new List<ProductListSelectedAnswer>(nSelectedAnswerCount);
                for (int i = 0; i < nSelectedAnswerCount; i++)
                {
                    var selectedAnswer = new ProductListSelectedAnswer();
                    selectedAnswer.LoadBinarySerialization(reader);
                    selectedAnswers.Add(selectedAnswer);
                }
                SelectedAnswers = selectedAnswers.AsReadOnly();                
            }
        }
        
    }

    /// <summary>
    /// One chosen answer, identified by question and answer backend names, serialized in the same
    /// XML and binary styles as ProductListSelectionParameters.
    /// </summary>
    public class ProductListSelectedAnswer //PRO-11390
    {
        public string QuestionBackendName { get; set; }
        public string AnswerBackendName { get; set; }
        public void GetSerialization(XmlWriter writer)
        {
            writer.WriteNodeValueAttr("QuestionBackendName", QuestionBackendName, true);
            writer.WriteNodeValueAttr("AnswerBackendName", AnswerBackendName, true);
        }
        /// <summary>
        /// Unknown element names are skipped, and a name with no element keeps its current value.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "QuestionBackendName":
                            QuestionBackendName = node.GetValueAttrValue<string>(null);
                            break;
                        case "AnswerBackendName":
                            AnswerBackendName = node.GetValueAttrValue<string>(null);
                            break;
                    }
                }
            }
        }
        protected const short _binarySerializeVersion = 1;
        public void GetBinarySerialization(SerializationWriter writer)
        {
            short version = _binarySerializeVersion;
            // Each answer record starts with its own version, which LoadBinarySerialization checks
            // separately from the parent's version.
            writer.WriteOptimized(version);
            writer.Write(QuestionBackendName);
            writer.Write(AnswerBackendName);
        }

        public void LoadBinarySerialization(SerializationReader reader)
        {
            short version = reader.ReadOptimizedInt16();
            if(version > _binarySerializeVersion)
                throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());

            QuestionBackendName = reader.ReadString();
            AnswerBackendName = reader.ReadString();
        }

    }
}
