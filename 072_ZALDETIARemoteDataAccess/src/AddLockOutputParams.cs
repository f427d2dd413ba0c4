/*
 * Holds a Succeeded flag, a lock ID, a lock type, a user and an acquisition date, and converts
 * them to and from a flat XML element named AddLockOutputParams. GetSerialization writes one child
 * element per field, and LoadSerialization, directly or through its string overload, reads them
 * back by name onto the existing object. The element layout matches AddLockInputParams without the
 * record list. It differs from that class in always writing Type and in reading AcquiredDate
 * without throwing.
 */
namespace ZALDETIA.RemoteDataAccess
{
    using System;
    using System.Globalization;
    using System.Text;
    using System.Xml;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.IDataAccess;
    public class AddLockOutputParams
    {
        public const string SerializationName = "AddLockOutputParams";
        public const int SerializationVersion = 1;
        public bool Succeeded { get; set; }
        public int ID { get; set; }
        public LockTypes Type { get; set; }
        public Guid UserID { get; set; }
        public string UserName { get; set; }
        public DateTime AcquiredDate { get; set; }

        /// <summary>
        /// Builds the XML text in a StringBuilder; disposing the writer at the end of the using
        /// block flushes the closing tags before sb is read.
        /// </summary>
        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                CultureInfo stringCulture = CultureInfo.InvariantCulture;
                writer.WriteStartElement(SerializationName);
                // Succeeded is written only when true and ID only when non-zero; because a missing
                // element leaves the reader's field unchanged, loading into a fresh object gives
                // false and 0 for them.
                if (Succeeded == true)
                {
                    writer.WriteStartElement("Succeeded");
                    writer.WriteString(Succeeded.ToString());
                    writer.WriteEndElement();
                }
                if (ID != 0)
                {
                    writer.WriteStartElement("ID");
                    writer.WriteString(ID.ToString());
                    writer.WriteEndElement();
                }
                // Unlike the other fields, Type is written even when it is LockTypes.NotSet, as
                // its integer value, so the reader always receives an explicit type.
                writer.WriteStartElement("Type");
                writer.WriteString(Convert.ToInt32(Type).ToString());
                writer.WriteEndElement();

                if (UserID != Guid.Empty)
                {
                    writer.WriteStartElement("UserID");
                    writer.WriteString(UserID.ToString());
                    writer.WriteEndElement();
                }
                if (!string.IsNullOrEmpty(UserName))
                {
                    writer.WriteStartElement("UserName");
                    writer.WriteString(UserName.ToString());
                    writer.WriteEndElement();
                }
                // AcquiredDate is a non-nullable DateTime, so it is always written, in the current
                // culture's format, which the TryParse below reads back under the reader's own
                // culture.
                if (AcquiredDate != null)
                {
                    writer.WriteStartElement("AcquiredDate");
                    writer.WriteString(AcquiredDate.ToString());
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Null or empty text leaves the object unchanged; malformed XML makes LoadXml throw an
        /// XmlException before any field is set.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml))
                return;

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }
        /// <summary>
        /// Elements that are absent keep their current values, and unknown names are skipped. A
        /// UserID that is not a Guid throws; an AcquiredDate that does not parse is skipped.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            // A null node leaves every field unchanged.
            if (rootNode == null)
                return;

            CultureInfo stringCulture = CultureInfo.InvariantCulture;
            Int32 parsedInt32;
            Boolean parsedBoolean;
            DateTime parsedDate;
            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType == XmlNodeType.Element)
                {
                    switch (node.Name)
                    {
                        case "Succeeded":
                            if (bool.TryParse(node.InnerText, out parsedBoolean))
                            {
                                this.Succeeded = parsedBoolean;
                            }
                            break;
                        case "ID":
                            // Text that does not parse as an integer leaves ID as it was.
                            if (Int32.TryParse(node.InnerText, out parsedInt32))
                            {
                                this.ID = parsedInt32;
                            }
                            break;
                        case "Type":
                            // Any integer is cast to LockTypes without a range check, so an
                            // undefined number is kept as is.
                            if (Int32.TryParse(node.InnerText, out parsedInt32))
                            {
                                this.Type = (LockTypes)parsedInt32;
                            }
                            break;
                        case "UserID":
                            if (!string.IsNullOrEmpty(node.InnerText))
                            {
                                this.UserID = new Guid(node.InnerText);
                            }
                            break;
                        case "UserName":
                            if (!string.IsNullOrEmpty(node.InnerText))
                            {
                                this.UserName = node.InnerText;
                            }
                            break;
                        case "AcquiredDate":
                            if (!string.IsNullOrEmpty(node.InnerText))
                            {
                                // A date this culture cannot read (a server with other regional
                                // settings) leaves AcquiredDate as it was instead of throwing, so
                                // the lock's ID still reaches the caller.
                                if (DateTime.TryParse(node.InnerText, out parsedDate))
                                {
                                    this.AcquiredDate = parsedDate;
                                }
                            }
                            break;
                    }
                }
            }
        }
    }

}
