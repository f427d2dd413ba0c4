/*
 * Holds one question's name, answer, use-default flag and required flag, and converts it to and
 * from a small XML fragment. A companion list type collects these questions and wraps their
 * fragments in a single root element. Each question is written as a root element with a Version
 * attribute and four children, each carrying its data in one Value attribute. Loading reads each
 * child's first attribute by position, so attribute order matters. The list's loader appends to
 * whatever the list already holds.
 */
using System;
using System.Data.SqlClient;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Defines the Question Data class used in EDIConfiguratorData
    /// </summary>
    public class EDIQuestionData
    {
        #region private properties
        /// <summary>
        /// Written out as the Version attribute; neither loader in this file reads it back.
        /// </summary>
        private const int SerializationVersion = 1;
        private string name;
        private string val;
        private bool usedefault;
        /// <summary>
        /// Starts true, so a fragment with no required element loads as required into a new object.
        /// </summary>
        private bool m_Required = true;
        #endregion
        #region Public methods

        /// <summary>
        /// DefaulttConstructor
        /// </summary>
        public EDIQuestionData()
        {

        }

        /// <summary>
        /// Copies the four values into a new object; strings are immutable, so sharing their
        /// references still leaves the copy independent.
        /// </summary>
        public EDIQuestionData CloneMe()
        {
            EDIQuestionData obj = new EDIQuestionData();
            obj.Name = this.Name;
            obj.UseDefault = this.UseDefault;
            obj.Value = this.Value;
            obj.Required = this.Required;
            return obj;
        }

        #endregion
        #region public properties
        /// <summary>
        /// Public accessor for the question name
        /// </summary>
        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// Public accessor for the answer
        /// </summary>
        public string Value
        {
            get { return val; }
            set { val = value; }
        }

        /// <summary>
        /// Public accessor for the flag that indicates if we are using the default answer
        /// </summary>
        public bool UseDefault
        {
            get { return usedefault; }
            set { usedefault = value; }
        }

        /// <summary>
        /// Public accessor for the Required property
        /// </summary>
        public bool Required
        {
            get { return m_Required; }
            set { m_Required = value; }
        }

        #endregion

        #region Serialization
        /// <summary>
        /// Gets the string serialization of this object.
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("EDIQuestionData");
            myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());

            myXmlTextWriter.WriteStartElement("name");
            myXmlTextWriter.WriteAttributeString("Value", Name);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("value");
            myXmlTextWriter.WriteAttributeString("Value", Value);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("usedefault");
            // bool.ToString gives "True" or "False", which Boolean.Parse in LoadSerialization
            // accepts.
            myXmlTextWriter.WriteAttributeString("Value", usedefault.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("required");
            myXmlTextWriter.WriteAttributeString("Value", Required.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
            // The writer buffers, so it must be flushed and closed before sb.ToString sees the
            // whole element.
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Loads an object from a string serialization
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(string serialization)
        {
			XmlDocument xmlDoc = new XmlDocument();
			// LoadXml throws XmlException on malformed text; the root element is then passed to
			// the node overload.
			xmlDoc.LoadXml(serialization);
			XmlNode node = xmlDoc.DocumentElement;
            LoadSerialization(node);
        }

        /// <summary>
        /// Loads an object from an XmlNode Serialization string
        /// </summary>
        /// <param name="serialization"></param>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode tmpNode;

            tmpNode = node.SelectSingleNode("name");
            // SelectSingleNode returns null when the child is absent, and GetAttrValue then throws
            // NullReferenceException; only the required element is guarded this way.
            name = GetAttrValue(tmpNode, 0);


            tmpNode = node.SelectSingleNode("value");
            val = GetAttrValue(tmpNode, 0);


            tmpNode = node.SelectSingleNode("usedefault");
            // Boolean.Parse ignores case and surrounding whitespace; any other text, such as
            // "yes", throws FormatException.
            usedefault = Boolean.Parse(GetAttrValue(tmpNode, 0));

            tmpNode = node.SelectSingleNode("required");
            // When the element is absent, m_Required keeps its current value: true on a fresh
            // object, but whatever was set before on a reused one.
            if (tmpNode != null)
                m_Required = Boolean.Parse(GetAttrValue(tmpNode, 0));
        }

        private string GetAttrValue(XmlNode node, int Count)
        {
            // Reads the attribute by position, not by name, so a child whose first attribute isn't
            // Value returns the wrong text; with no attributes, Item returns null and .Value
            // throws.
            return node.Attributes.Item(Count).Value;
        }
        #endregion
    }

    /// <summary>
    /// Provides an indexing structure for EDIQuestionData obkects
    /// </summary>
    public class EDIQuestionDataList : ZALDETIAArrayList
    {
        #region private properties
        private const int SerializationVersion = 1;
        #endregion
        /// <summary>
        /// Strongly typed indexor for the EDIQuestionDataList class
        /// </summary>
        public new EDIQuestionData this[int indexin]
        {
            // The cast throws InvalidCastException if the base list holds an item of another type.
            get { return (EDIQuestionData)base[indexin]; }
            set { base[indexin] = value; }
        }

        /// <summary>
        /// Deep Copies this object
        /// </summary>
        /// <returns></returns>
        public EDIQuestionDataList CloneMe()
        {
            EDIQuestionDataList objRV = new EDIQuestionDataList();
            // Each item is cloned, so the returned list and this one share no question objects.
            foreach (EDIQuestionData obj in (EDIQuestionDataList)this)
            {
                objRV.Add(obj.CloneMe());
            }
            return objRV;
        }

        /// <summary>
        /// Gets this object's serialization
        /// </summary>
        /// <returns></returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            myXmlTextWriter.WriteStartElement("EDIQuestionDatas");
            myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());
            foreach (EDIQuestionData obj in (EDIQuestionDataList)this)
            {
                // WriteRaw inserts the child's text unescaped, relying on each question's output
                // already being a complete element.
                myXmlTextWriter.WriteRaw(obj.GetSerialization());
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Loads a serialized object
        /// </summary>
        /// <param name="sXML"></param>
        public void LoadSerialization(string sXML)
        {
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(sXML);
			XmlNode node = xmlDoc.DocumentElement;
            // Every child node is treated as a question element; the root's Version attribute is
            // not checked.
            foreach (XmlNode questionNode in node.ChildNodes)
            {
                EDIQuestionData Item = new EDIQuestionData();
                Item.LoadSerialization(questionNode);
                // Items are appended, so loading into a non-empty list keeps its earlier entries.
                // For example, two loads of a two-question fragment give four items.
                Add(Item);
            }
        }
    }
}
