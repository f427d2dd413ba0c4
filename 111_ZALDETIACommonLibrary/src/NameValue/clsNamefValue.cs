/*
 * Holds a name, a single-precision float and a GUID, copies itself through Clone, and persists to
 * XML and to binary. The XML writer wraps the elements written by the virtual
 * WriteSerializedProperties in a clsnamefvalue element, so a subclass can change what is written.
 * The loader finds name, value and id by element name, so the order of those elements does not
 * matter to it. Float text is written and read with the invariant culture, so 2.5 round-trips as
 * "2.5" under any current culture.
 */
using System;
using System.Xml;
using System.Text;
using WeltaRia.WebCommon;
using System.Globalization;
using System.IO;



namespace ZALDETIA.CommonLibrary.NameValue
{
    /// <summary>
    /// Description: This object is a generic key/value pair that persist
    /// </summary>
    public class clsNamefValue : WELLERIABinarySerialization, ICloneable
    {
        #region Class level serialization variables
        //DO NOT DELETE THIS CONSTANT either.
        private const int SerializationVersion = 1;
        /// <summary>
        /// This is written as the first binary field and compared on load. Data carrying a
        /// different version is rejected with an exception before any field is read.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;		// if this is ever changed it's likel i should change the binary serialize/deserialize code
        //DO NOT DELETE THIS CONSTANT or you'll be hosed and fucked as hell because the serializations will no longer work.
        #endregion

        private string name;
        private float val;
        private Guid id;

        #region Public Implementation

        #region Constructors
        /// <summary>
        /// This leaves the name null, the value 0 and the ID Guid.Empty.
        /// </summary>
        public clsNamefValue()
        {
        }
        /// <summary>
        /// With no GUID argument the ID stays Guid.Empty.
        /// </summary>
        public clsNamefValue(string n, float v)
        {
            name = n;
            val = v;
        }
        public clsNamefValue(string n, float v, Guid i)
        {
            name = n;
            val = v;
            id = i;

        }
        #endregion

        #region Class Properties
        public string Name
        {
            get { return name; }
            set { name = value; }
        }
        public float Value
        {
            get { return val; }
            set { val = value; }
        }
        public Guid ID
        {
            get { return id; }
            set { id = value; }
        }
        /// <summary>
        /// Clone builds a new clsNamefValue from the three fields. A subclass that does not
        /// override it therefore gets a base-class copy without its own fields.
        /// </summary>
        public virtual object Clone()
        {
            return new clsNamefValue(name, val, id);
        }
        #endregion

        #region XMLSerialization
        public string GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            XmlWriter myWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings());

            GetSerialization(myWriter);
            myWriter.Flush();
            myWriter.Close();

            return myStringBuilder.ToString();
        }
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("clsnamefvalue");
            WriteSerializedProperties(myXmlTextWriter);
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Writes id, name and value in that order, each in a Value attribute. An override that
        /// calls the base keeps these three elements for LoadSerialization to find.
        /// </summary>
        virtual protected void WriteSerializedProperties(XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("id");
            myXmlTextWriter.WriteAttributeString("Value", id.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("name");
            myXmlTextWriter.WriteAttributeString("Value", Name);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("value");
            // InvariantCulture always uses '.' as the decimal mark, so 0.75 is written 0.75 and
            // not 0,75 under a comma-decimal culture.
            myXmlTextWriter.WriteAttributeString("Value", Value.ToString(CultureInfo.InvariantCulture));
            myXmlTextWriter.WriteEndElement();

        }
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }
        public void LoadSerialization(XmlNode node)
        {
            // Loading needs name, value and id children, each with at least one attribute, and
            // reads the first attribute by position. A failure on a later element leaves the
            // fields read before it already overwritten.
            XmlNode n = node.SelectSingleNode("name");
            name = GetAttrValue(n, 0);
            n = node.SelectSingleNode("value");
            // This must parse with the same culture the writer used, or "0.75" could be misread in
            // a comma-decimal culture.
            val = Convert.ToSingle(GetAttrValue(n, 0), CultureInfo.InvariantCulture);
            n = node.SelectSingleNode("id");
            id = new Guid(GetAttrValue(n, 0));

        }
        /// <summary>
        /// Count is a zero-based attribute index, and every call here passes 0.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            return node.Attributes.Item(Count).Value;
        }
        #endregion

        #region Binary Serialization Implementation
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Binary order is version, ID, Name, Value, which differs from the XML element order.
            // LoadBinarySerialization must read in exactly this order.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ID);
            writer.Write(Name);
            writer.Write(Value);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            //Read in the version and check against the constant.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            ID = reader.ReadGuid();
            name = reader.ReadString();
            Value = reader.ReadSingle();

            // Only a top-level call (CalledFromParent false) closes the reader. A nested call
            // leaves it open for the caller.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        #endregion
    }
}
