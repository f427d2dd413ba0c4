/*
 * Carries the fields for adding a lock, including a list of locked records, and converts them to
 * and from a flat XML element named AddLockInputParams. GetSerialization writes one child element
 * for each field that differs from its default. LoadSerialization reads those children back onto
 * an existing object by element name, so text written by one instance can be loaded into another.
 * The string overload parses the text and passes its document element to the XmlNode overload,
 * which sets the fields. Loading changes only fields whose elements are present, so all other
 * fields keep whatever the object held before.
 */
namespace ZALDETIA.RemoteDataAccess
{
    using System;
    using System.Globalization;
    using System.Linq;
    using System.Text;
    using System.Xml;
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.IDataAccess;
	
	public class AddLockInputParams
	{
		/// <summary>
		/// Name of the root element that GetSerialization writes; LoadSerialization does not check
		/// the root's name when reading.
		/// </summary>
		public const string SerializationName = "AddLockInputParams";
		public const int SerializationVersion = 1;
		public bool Succeeded {  get; set;}
        public int ID { get; set; }
        public LockTypes Type { get; set; }
        public Guid UserID { get; set; }
        public string UserName { get; set; }
        public DateTime AcquiredDate { get; set; }
        public LockToRecordList LockToRecords { get; set; }

        /// <summary>
        /// Builds the XML text in a StringBuilder; disposing the writer at the end of the using
        /// block flushes every closing tag before sb is read.
        /// </summary>
        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                CultureInfo stringCulture = CultureInfo.InvariantCulture;
                writer.WriteStartElement(SerializationName);
                // Fields at their default (Succeeded false, ID 0, Type NotSet, empty UserID or
                // UserName, null LockToRecords) are left out, and LoadSerialization leaves such
                // fields untouched, so loading into a reused object keeps its old values for them.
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
                if (Type != LockTypes.NotSet)
                {
                    writer.WriteStartElement("Type");
                    // The enum is written as its integer value, e.g. a member with value 2 becomes
                    // "2", which the Type case of LoadSerialization casts back to LockTypes.
                    writer.WriteString(Convert.ToInt32(Type).ToString());
                    writer.WriteEndElement();
                }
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
                // AcquiredDate is a non-nullable DateTime, so it is always written, even at its
                // default; ToString uses the current culture, so the reader must run under a
                // culture that reads the same format.
                if (AcquiredDate != null)
                {
                    writer.WriteStartElement("AcquiredDate");
                    writer.WriteString(AcquiredDate.ToString());
                    writer.WriteEndElement();
                }
                if (LockToRecords != null)
                {
                    writer.WriteStartElement("LockToRecords");
                    // LoadSerialization reads this text as records joined by ';', each being an
                    // integer ID and a Guid joined by ':'.
                    writer.WriteString(LockToRecords.DelimitatedString());
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            return sb.ToString();
        }

        /// <summary>
        /// Does nothing for null or empty text; malformed XML makes LoadXml throw an XmlException
        /// before any field changes.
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
        /// Walks only the direct element children of rootNode, skipping text and comment nodes and
        /// any unknown element names; a field whose element is absent keeps its current value.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
                return;
			
			CultureInfo stringCulture = CultureInfo.InvariantCulture;
            Int32 parsedInt32;
            Boolean parsedBoolean;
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
                            // TryParse sets id to 0 on failure, but ID is only assigned on
                            // success, so text such as "abc" leaves ID unchanged.
                            int id = int.MinValue;
                            if (int.TryParse(node.InnerText, out id))
                            {
                                this.ID = id;
                            }
                            break;
                        case "Type":
                            if (Int32.TryParse(node.InnerText, out parsedInt32))
                            {
                                // The integer is cast without checking it against the defined
                                // LockTypes members, so an undefined number is stored as is.
                                this.Type = (LockTypes)parsedInt32;
                            }
                            break;
                        case "UserID":
                            if (!string.IsNullOrEmpty(node.InnerText))
                            {
                                // Text that is not a Guid makes the constructor throw a
                                // FormatException, and the remaining elements are not read.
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
                                // Convert.ToDateTime parses with the current culture and throws a
                                // FormatException on text it cannot read.
                                this.AcquiredDate = Convert.ToDateTime(node.InnerText);
                            }
                            break;
                        case "LockToRecords":
                            if (!string.IsNullOrEmpty(node.InnerText))
                            {
                                // The list is created or cleared before parsing, so loaded records
                                // replace earlier ones instead of being appended; if a record
                                // throws midway, the list holds only the records before it.
                                if (this.LockToRecords == null)
                                {
                                    this.LockToRecords = new LockToRecordList();
                                }
                                else
                                {
                                    this.LockToRecords.Clear();
                                }
                                string[] records = node.InnerText.Split(';');
                                for (int recordsIndex = 0; recordsIndex < records.Count(); recordsIndex++)
                                {
                                    // Example: "5:<guid>;7:<guid>" yields two records with
                                    // RecordID 5 and 7. A piece without ':' (including the empty
                                    // piece after a trailing ';') has no record[1] and throws
                                    // IndexOutOfRangeException.
                                    string[] record = records[recordsIndex].Split(':');
                                    LockToRecord oLockToRecord = new LockToRecord();
                                    // An ID that does not parse leaves RecordID at its default
                                    // while the Guid is still read.
                                    if (int.TryParse(record[0], out parsedInt32))
                                    {
                                        oLockToRecord.RecordID = parsedInt32;
                                    }
                                    oLockToRecord.RecordGuid = new Guid(record[1]);
                                    this.LockToRecords.Add(oLockToRecord);
                                }
                            }
                            break;
                    }
                }
            }
        }
	}
}
