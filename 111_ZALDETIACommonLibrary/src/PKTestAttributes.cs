using System;
using System.Data.SqlTypes;
using System.Globalization;
using System.Xml;
using System.IO;
using System.Text;
using System.Xml.Serialization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// This class is used for designer attributes that are added to PKTests specifically for the purpose of 
    /// performing pk pricing based on the designer attributes. (See pk task 25747)
    /// </summary>
    public class PKTestPriceMod : WELLERIABinarySerialization
    {
        /// <summary>
        /// The Serialization Name
        /// </summary>
        public const String SerializationName = "PKTestPriceMod";

        /// <summary>
        /// The Serialization Version
        /// </summary>
        public const int SerializationVersion = 1;

        /// <summary>
        /// The Binary Serialize Version
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        #region Properties
        /// <summary>
        /// Gets or sets the price mod ID.
        /// </summary>
        /// <value>The price mod ID.</value>
        public int PriceModID { get; set; }

        /// <summary>
        /// Gets or sets the name of the mod.
        /// </summary>
        /// <value>The name of the mod.</value>
        public String ModName { get; set; }

        /// <summary>
        /// Gets or sets the modifier.
        /// </summary>
        /// <value>The modifier.</value>
        public Double ModValue { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [mod visible] or not.
        /// </summary>
        /// <value><c>true</c> if [mod visible]; otherwise, <c>false</c>.</value>
        public bool ModVisible { get; set; }

        /// <summary>
        /// Gets or sets the mod order.
        /// </summary>
        /// <value>The mod order.</value>
        public int ModOrder { get; set; }

        /// <summary>
        /// Gets or sets the line item number.
        /// </summary>
        /// <value>The line item number.</value>
        public int LineItemNumber { get; set; }

        #endregion
        #region Methods

        /// <summary>
        /// Gets the serialized xml.
        /// </summary>
        /// <returns></returns>
        public String GetSerialization()
        {
            // Settings come from a shared helper so every price mod fragment is written with the
            // same XML options.
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                // The writer must be disposed before reading the builder, or buffered output may
                // be missing from the string.
                WriteSerialization(writer);
            }

            return sb.ToString();
        }

        /// <summary>
        /// Writes the serialization.
        /// </summary>
        /// <param name="writer">The writer.</param>
        public void WriteSerialization(XmlWriter writer)
        {
            // Invariant culture keeps the decimal separator stable, so ModValue text such as 1.5
            // reads back the same on any machine.
            IFormatProvider formatProvider = CultureInfo.InvariantCulture;
            /* Start Tag */
            writer.WriteStartElement(SerializationName);

            // Only non-default values are written; a missing element leaves the property at its
            // default when loaded, so zero or negative numbers, false and empty names do not
            // round-trip as elements.
            if (this.LineItemNumber > 0)
            {
                writer.WriteStartElement("LineItemNumber");
                writer.WriteString(this.LineItemNumber.ToString());
                writer.WriteEndElement();
            }

            if (!String.IsNullOrEmpty(this.ModName))
            {
                writer.WriteStartElement("ModName");
                writer.WriteString(this.ModName);
                writer.WriteEndElement();
            }

            if (this.ModOrder > 0)
            {
                writer.WriteStartElement("ModOrder");
                writer.WriteString(this.ModOrder.ToString());
                writer.WriteEndElement();
            }

            // A ModValue of exactly 0 is omitted, so it loads back as 0 through the default value.
            if (this.ModValue != 0)
            {
                writer.WriteStartElement("ModValue");
                writer.WriteString(this.ModValue.ToString(formatProvider));
                writer.WriteEndElement();
            }

            if (this.ModVisible)
            {
                writer.WriteStartElement("ModVisible");
                writer.WriteString(this.ModVisible.ToString());
                writer.WriteEndElement();
            }

            if (this.PriceModID > 0)
            {
                writer.WriteStartElement("PriceModID");
                writer.WriteString(this.PriceModID.ToString());
                writer.WriteEndElement();
            }

            /* Close Tag */
            writer.WriteEndElement();
        }

        /// <summary>
        /// Loads the serialized xml.
        /// </summary>
        /// <param name="xml">The XML.</param>
        public void LoadSerialization(String xml)
        {

            // A null or empty string leaves every property unchanged instead of throwing.
            if (String.IsNullOrEmpty(xml))
            { return; }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);

            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Loads the serialization.
        /// </summary>
        /// <param name="rootNode">The root node.</param>
        public void LoadSerialization(XmlNode rootNode)
        {
            // A null root leaves the object as it is.
            if (rootNode == null)
            { return; }

            IFormatProvider formatProvider = CultureInfo.InvariantCulture;

            // A CultureInfo attribute on the root overrides the invariant culture, so ModValue
            // text is parsed with that culture's number format.
            if (rootNode.Attributes != null)
            {
                XmlNode cultureInfoAttribute = rootNode.Attributes.GetNamedItem("CultureInfo");
                if (cultureInfoAttribute != null)
                {
                    formatProvider = new CultureInfo(cultureInfoAttribute.Value, true);
                }
            }

            // Elements are matched by name, so their order does not matter; unknown names and text
            // or comment nodes are ignored.
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element)
                { continue; }

                switch (node.Name)
                {

                    case "LineItemNumber":
                        {
                            int intVal;
                            // Unparseable integers are skipped and the previous value is kept.
                            if (Int32.TryParse(node.InnerText, out intVal))
                            { this.LineItemNumber = intVal; }

                            continue;
                        }

                    case "ModName":
                        {
                            this.ModName = node.InnerText;
                            continue;
                        }

                    case "ModOrder":
                        {
                            int intVal;
                            if (Int32.TryParse(node.InnerText, out intVal))
                            { this.ModOrder = intVal; }

                            continue;
                        }

                    case "ModValue":
                        {
                            // Unlike the other fields, a bad ModValue throws a FormatException
                            // rather than being skipped.
                            this.ModValue = Convert.ToDouble(node.InnerText, formatProvider);
                            continue;
                        }

                    case "ModVisible":
                        {
                            bool blnVal;
                            if (Boolean.TryParse(node.InnerText, out blnVal))
                            { this.ModVisible = blnVal; }

                            continue;
                        }

                    case "PriceModID":
                        {
                            int intVal;
                            if (Int32.TryParse(node.InnerText, out intVal))
                            { this.PriceModID = intVal; }

                            continue;
                        }
                }
            }
        }

        /// <summary>
        /// Gets the binary serialization byte array.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="CalledFromParent">TRUE if the root object of this object is calling to get a byte array.
        /// FALSE if discreet object calls to get a byte array.</param>
        /// <returns></returns>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // The binary order must match LoadBinarySerialization exactly; the stream carries no
            // field names.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.ModVisible);
            writer.Write(this.ModValue);
            writer.WriteOptimized(this.LineItemNumber);
            writer.WriteOptimized(this.ModOrder);
            writer.WriteOptimized(this.PriceModID);
            writer.Write(this.ModName);

            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads the binary serialization.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="CalledFromParent">TRUE if the object calling this function is the parent.
        /// FALSE if this object is called outside the assembly.</param>
        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            Int16 iVersion = reader.ReadOptimizedInt16();
            // Only version 1 is accepted; any other leading version aborts the load.
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            this.ModVisible = reader.ReadBoolean();
            this.ModValue = reader.ReadDouble();
            this.LineItemNumber = reader.ReadOptimizedInt32();
            this.ModOrder = reader.ReadOptimizedInt32();
            this.PriceModID = reader.ReadOptimizedInt32();
            this.ModName = reader.ReadString();

            // A nested load leaves the reader open so the parent can read the fields after this
            // one.
            if (!CalledFromParent)
            { reader.Close(); }
        }

        #endregion
    }

    /// <summary>
    /// A PKTestAttribute represents all the attributes from an attempt of creating a pk to compare towards a
    /// DCT test case.  Each attribute has a value of the attribute and a line item number associated with it.
    /// </summary>
    public class PKTestAttribute : WELLERIABinarySerialization
    {
        /// <summary>
        /// The binary serialize version
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        #region Properties
        /// <summary>
        /// Gets or sets the name of the attribute.
        /// </summary>
        /// <value>The name of the attribute.</value>
        public string Name { get; set; }

        /// <summary>
        /// Gets or sets the value of the attribute.
        /// </summary>
        /// <value>The value of the attribute.</value>
        public string Value { get; set; }
        
        /// <summary>
        /// Gets or sets the line item number.
        /// </summary>
        /// <value>The line item number.</value>
        public int LineItemNumber { get; set; }
        #endregion

        #region Methods
        /// <summary>
        /// Gets the binary serialization byte array.
        /// </summary>
        /// <param name="writer">The writer.</param>
        /// <param name="CalledFromParent">TRUE if the root object of this object is calling to get a byte array.
        /// FALSE if discreet object calls to get a byte array.</param>
        /// <returns></returns>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            // Field order here is the binary contract with LoadBinarySerialization below.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(this.Name);
            writer.Write(this.Value);
            writer.WriteOptimized(this.LineItemNumber);

            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Loads the binary serialization.
        /// </summary>
        /// <param name="reader">The reader.</param>
        /// <param name="CalledFromParent">TRUE if the object calling this function is the parent.
        /// FALSE if this object is called outside the assembly.</param>
        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            Int16 iVersion = reader.ReadOptimizedInt16();
            if (iVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            this.Name = reader.ReadString();
            this.Value = reader.ReadString();
            this.LineItemNumber = reader.ReadOptimizedInt32();

            // Only a standalone load closes the reader; a parent still needs it.
            if (CalledFromParent == false)
            { reader.Close(); }
        }

        #endregion
    }

    /// <summary>
    /// A list of <see cref="PKTestAttribute"/>, serializable to binary.
    /// </summary>
    public class PKTestAttributeList : WELLERIABinarySerializationList<PKTestAttribute>
    {
        /// <summary>
        /// Member variable containing the current version of the binary serialization.
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Gets the version of the current binary serilization scheme.
        /// </summary>
        /// <value>The binary serialize version.</value>
        protected override Int16 BinarySerializeVersion
        {
            // The list base class writes and checks this version for the list as a whole,
            // separately from each item's own version.
            get { return m_iBinarySerializeVersion; }
        }

        /// <summary>
        /// Gets the Type object the inherited class contains.
        /// </summary>
        /// <value>The type of the child object.</value>
        protected override Type ChildObjectType
        {
            // Tells the list base class which type to create for each stored item.
            get { return typeof(PKTestAttribute); }
        }
    }
}
