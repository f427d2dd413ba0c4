/*
 * Describes one line of a previous order chosen for reorder: its old line item ID, its order
 * number, its major and minor line numbers and its description. It serializes to an XML fragment
 * and to a versioned binary stream, and LineItemMasterReorderLineList calls the XML methods for
 * each of its items.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class LineItemMasterReorderLine : WELLERIABinarySerialization
    {
        private short m_iBinarySerializeVersion = 1;

        #region Public Properties

        public Guid PreviousLineItemMasterID { get; set; }
        public string PreviousOrderNumber { get; set; }
        public int PreviousMajorLineNumber { get; set; }
        public int PreviousMinorLineNumber { get; set; }
        public string PreviousLineDescription { get; set; }

        #endregion Public Properties

        #region Public Functions

        /// <summary>
        /// All five properties are strings or value types, so a member-wise copy gives an
        /// independent clone.
        /// </summary>
        public LineItemMasterReorderLine Clone()
        {
            return new LineItemMasterReorderLine()
            {
                PreviousOrderNumber = PreviousOrderNumber,
                PreviousLineItemMasterID = PreviousLineItemMasterID,
                PreviousMajorLineNumber = PreviousMajorLineNumber,
                PreviousMinorLineNumber = PreviousMinorLineNumber,
                PreviousLineDescription = PreviousLineDescription
            };
        }

        public string GetSerialization()
        {
            var xmlOutput = new StringBuilder();
            var xw = XmlWriter.Create(xmlOutput, XmlSettingHelper.GetSettings());

            // The root element is named LineItemMasterReorderDetails, the same as the details
            // class's root. The list's loader does not check child element names, so this does not
            // affect loading.
            xw.WriteStartElement("LineItemMasterReorderDetails");

            // Unlike the details class, every field is written even when it is empty; the numbers
            // are written as decimal text and the Guid in its standard string form.
            xw.WriteElementString("PreviousLineItemMasterID", PreviousLineItemMasterID.ToString());
            xw.WriteElementString("PreviousOrderNumber", PreviousOrderNumber);
            xw.WriteElementString("PreviousMajorLineNumber", PreviousMajorLineNumber.ToString());
            xw.WriteElementString("PreviousMinorLineNumber", PreviousMinorLineNumber.ToString());
            xw.WriteElementString("PreviousLineDescription", PreviousLineDescription);

            xw.WriteEndElement();

            xw.Flush();
            xw.Close();

            return xmlOutput.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            var xnd = new XmlDocument();
            xnd.LoadXml(serialization);

            LoadSerialization(xnd.DocumentElement);
        }

        /// <summary>
        /// Unknown elements are ignored. new Guid and Convert.ToInt32 throw on text they cannot
        /// parse, such as an empty PreviousMajorLineNumber element, and the exception ends the rest
        /// of the load.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            foreach (XmlNode child in node.ChildNodes)
                switch (child.Name)
                {
                    case "PreviousLineItemMasterID":
                        PreviousLineItemMasterID = new Guid(child.InnerText);
                        break;
                    case "PreviousOrderNumber":
                        PreviousOrderNumber = child.InnerText;
                        break;
                    case "PreviousMajorLineNumber":
                        PreviousMajorLineNumber = Convert.ToInt32(child.InnerText);
                        break;
                    case "PreviousMinorLineNumber":
                        PreviousMinorLineNumber = Convert.ToInt32(child.InnerText);
                        break;
                    case "PreviousLineDescription":
                        PreviousLineDescription = child.InnerText;
                        break;
                }
        }

        /// <summary>
        /// The Guid uses the plain Write overload and is read back with ReadGuid. The order (Guid,
        /// order number, major, minor, description) must match LoadBinarySerialization exactly.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(PreviousLineItemMasterID);
            writer.WriteOptimized(PreviousOrderNumber);
            writer.WriteOptimized(PreviousMajorLineNumber);
            writer.WriteOptimized(PreviousMinorLineNumber);
            writer.WriteOptimized(PreviousLineDescription);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            PreviousLineItemMasterID = reader.ReadGuid();
            PreviousOrderNumber = reader.ReadOptimizedString();
            PreviousMajorLineNumber = reader.ReadOptimizedInt32();
            PreviousMinorLineNumber = reader.ReadOptimizedInt32();
            PreviousLineDescription = reader.ReadOptimizedString();

            // When called from a parent, the reader stays open for the parent's remaining reads.
            if (!CalledFromParent)
                reader.Close();
        }

        #endregion Public Functions
    }
}
