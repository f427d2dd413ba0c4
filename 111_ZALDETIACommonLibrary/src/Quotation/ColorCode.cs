using System;
using System.IO;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// This class is the equivalent of ColorSpecial1 where it is a way to uniquely
    /// identify a color.
    /// </summary>
    public class ColorCode : WELLERIABinarySerialization
    {
        /// <summary>
        /// Binary format version; the field order in GetBinarySerialization and
        /// LoadBinarySerialization must change together with it.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        private const string NODE_COLOR_ID = "SpecialColorCodeID";
        private const string NODE_CODE = "SpecialColorCode";
        private const string NODE_DESCRIPTION = "SpecialColorDescription";
        private const string NODE_TYPE = "SpecialColorType";
        /// <summary>
        /// -1 marks an ID that is not set; Equals treats any code with this ID as unequal to
        /// everything, itself included.
        /// </summary>
        private int m_iID = -1;
        private string m_sCode = "";
        private string m_sDescription = "";

        /// <summary>
        /// Constructor
        /// </summary>
        public ColorCode()
        {
        }

        /// <summary>
        /// Constructor that copies an object.
        /// </summary>
        public ColorCode(ColorCode oMaster)
        {
            // Field-by-field copy; strings are immutable, so the copy is independent of oMaster.
            this.ID = oMaster.ID;
            this.Code = oMaster.Code;
            this.Description = oMaster.Description;
            this.ColorType = oMaster.ColorType;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        /// <summary>
        /// Color Code (ie: RD17).
        /// </summary>
        public string Code
        {
            get { return m_sCode; }
            set { m_sCode = value; }
        }

        /// <summary>
        /// Color Type.  This is the actual identity of the color.  (ie:  RD)
        /// </summary>
        public string ColorType { get; set; }

        /// <summary>
        /// Color Description.  This tells us what the color means.
        /// </summary>
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        /// <summary>
        /// Returns the Color Code.
        /// </summary>
        /// <returns></returns>
        public override string ToString()
        {
            return this.Code;
        }

        /// <summary>
        /// Serialization for a ColorCode
        /// </summary>
        /// <param name="myXmlTextWriter"></param>
        public void GetSerialization(System.Xml.XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("specialcolor");

            myXmlTextWriter.WriteStartElement(NODE_COLOR_ID, null);
            // Values go in CDATA so characters such as <, & and quotes need no escaping; a value
            // containing "]]>" is split by XmlWriter.
            myXmlTextWriter.WriteCData(this.ID.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement(NODE_CODE, null);
            myXmlTextWriter.WriteCData(this.Code);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement(NODE_DESCRIPTION, null);
            myXmlTextWriter.WriteCData(this.Description);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement(NODE_TYPE, null);
            // ColorType has no default, so a null here writes an empty CDATA section.
            myXmlTextWriter.WriteCData(this.ColorType);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Returns serialization as string. 
        /// </summary>
        /// <returns></returns>
        /// <remarks>  Serialization XML note: Most of this objects properties are enclosed in CDATA blocks to avoif 
        /// invalid XML tokens ( >, <, ", ', &, unicode non printable ) </remarks>		
        public string GetSerialization()
        {
            var sb = new StringBuilder();
            // The XML writer is not disposed on an exception in GetSerialization; it only holds
            // the StringBuilder.
            var xmlWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            GetSerialization(xmlWriter);

            xmlWriter.Flush();
            xmlWriter.Close();
            return sb.ToString();
        }

        /// <summary>
        /// De-serializes string into object.
        /// </summary>
        /// <param name="RootNode"></param>
        /// <remarks> Deserialization note: accepts CDATA type nodes</remarks>
        public void LoadSerialization(XmlNode RootNode)
        {
            // Find all child nodes
            foreach (XmlNode node in RootNode.ChildNodes)
            {
                // Check if it is an element
                if (node.NodeType == XmlNodeType.Element)
                {
                    // Pull inner text
                    string sText = node.InnerText;

                    // Unknown element names are ignored, and fields whose elements are missing
                    // keep their current values.
                    switch (node.Name)
                    {
                        case NODE_COLOR_ID:
                            // An empty ID element leaves ID unchanged (normally -1) instead of
                            // failing int.Parse; non-numeric text still throws.
                            if (string.IsNullOrEmpty(sText))
                                continue;
                            ID = int.Parse(sText);
                            break;
                        case NODE_CODE:
                            Code = sText;
                            break;
                        case NODE_DESCRIPTION:
                            Description = sText;
                            break;
                        case NODE_TYPE:
                            ColorType = sText;
                            break;
                    }
                }
            }
            // Set ColorType
            if (string.IsNullOrEmpty(ColorType) && Code.Length > 2)
            {
                //if you don't fill out the type of the color in the XML, then we'll chop it off the code.
                ColorType = Code.Substring(0, 2);
            }
        }

        /// <summary>
        /// De-Serialization of string into object
        /// </summary>
        /// <param name="serialization"></param>
        /// <remarks> Deserialization note: accepts CDATA type nodes</remarks>
        public void LoadSerialization(string serialization)
        {
            System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
            xmldoc.LoadXml(serialization);

            // LoadXml throws on malformed input before any property changes.
            LoadSerialization(xmldoc.DocumentElement);
        }

        /// <summary>
        /// Writes a binary serialization of this object for quicker transfer over networks.
        /// </summary>
        /// <param name="writer"></param>
        /// <param name="CalledFromParent"></param>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // properties
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // The binary order is Code, Description, ID, ColorType and differs from the XML order;
            // reader and writer must stay in step.
            writer.Write(this.Code);
            writer.Write(this.Description);
            writer.Write(this.ID);
            writer.Write(this.ColorType);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Populates instance from serialized binary data instead of XML.
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="CalledFromParent"></param>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new System.Exception(SerializationReader.GetVersionMismatchMessage());

            // properties
            this.Code = reader.ReadString();
            this.Description = reader.ReadString();
            // Plain 32-bit read to match writer.Write(int); an optimized read here would misalign
            // every later field.
            this.ID = reader.ReadInt32();
            this.ColorType = reader.ReadString();

            if (!CalledFromParent)
                reader.Close();
        }


        /// <summary>
        /// ColorCodes are equal if the codes are the same and both IDs are valid (not -1).
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            // Equality is by Code only, and only when both IDs are set; descriptions and types are
            // ignored.
            if (obj is ColorCode)
            {
                var rhs = (ColorCode)obj;
                if ((rhs.ID == -1) || (this.ID == -1))
                    return false;

                return rhs.Code == this.Code;
            }
            return false;
        }

        /// <summary>
        /// hasher.
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            // Hashes the Code, which is what Equals compares, so equal ColorCodes hash alike.
            return this.Code == null ? 0 : this.Code.GetHashCode();
        }

        /// <summary>
        /// wrapper for Equals().
        /// </summary>
        /// <param name="rhs"></param>
        /// <param name="lhs"></param>
        /// <returns></returns>
        public static bool operator ==(ColorCode rhs, ColorCode lhs)
        {
            // Cast to object so the null test does not recurse back into this operator.
            if ((object)rhs == null)
                return (object)lhs == null;
            return rhs.Equals(lhs);
        }

        /// <summary>
        /// wrapper for Equals().
        /// </summary>
        /// <param name="rhs"></param>
        /// <param name="lhs"></param>
        /// <returns></returns>
        public static bool operator !=(ColorCode rhs, ColorCode lhs)
        {
            return !(rhs == lhs);
        }
    }
}
