/*
 * Turns lead time codes, lists of them and synchronization table stamps into XML and back, and
 * fills lead time codes from database rows or from binary streams. A LeadTimeCode writes its own
 * element through an XmlWriter, and LeadTimeCodeList wraps those elements in one list element and
 * rebuilds the list from its LeadTimeCode children. The XML loaders walk child elements by name
 * and leave a property unchanged when its element is missing or cannot be parsed. The binary pair
 * writes fields behind a version number and must read them back in the same order.
 * SynchronizationTable keeps a table type and a last-modified time, both written as
 * culture-independent text.
 */
using System;

using System.Globalization;
using System.Text;
using System.Xml;
using System.IO;
using System.Data.Common;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Summary description for LeadTimeCode.
	/// </summary>
	public class LeadTimeCode : WELLERIABinarySerialization
	{
		public Guid ID { get; set; }
		public String Code { get; set; }
		public String Description { get; set; }
		public Int32 LeadTime { get; set; }
		/// <summary>
		/// Filled from the "Type" column; in XML it is written only when above zero, so a zero or
		/// negative value is not written and loads back as whatever the target object already
		/// holds.
		/// </summary>
		public Int32 LeadTimeType { get; set; }

        /// <summary>
        /// A null reader leaves the object unchanged, and a DBNull column leaves its property at
        /// its current value; all five named columns must exist in the row, or the reader's indexer
        /// throws.
        /// </summary>
        public void FillDataFromReader(DbDataReader DbReader)
        {
            if (DbReader == null)
            {
                return;
            }

            if (DbReader["ID"] != System.DBNull.Value)
            {
                // Parsing the ToString text accepts a column that holds either a Guid or its
                // string form; text that is not a GUID throws FormatException.
                this.ID = new Guid(DbReader["ID"].ToString());
            }

            if (DbReader["Code"] != System.DBNull.Value)
            {
                this.Code = Convert.ToString(DbReader["Code"]);
            }

            if (DbReader["Description"] != System.DBNull.Value)
            {
                this.Description = Convert.ToString(DbReader["Description"]);
            }

            if (DbReader["LeadTime"] != System.DBNull.Value)
            {
                this.LeadTime = Convert.ToInt32(DbReader["LeadTime"]);
            }
            
            if (DbReader["Type"] != System.DBNull.Value)
            {
                this.LeadTimeType = Convert.ToInt32(DbReader["Type"]);
            }
        }

        /// <summary>
        /// Delegates to the writer overload, so the element is the same whether it stands alone or
        /// is nested inside a LeadTimeCodeList.
        /// </summary>
        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
            }
            return myStringBuilder.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
		{
			// ID and LeadTime are always written, even as an empty GUID or zero; Code and
			// Description are left out when null or empty, and they then load back as the target
			// object's existing values.
			myXmlTextWriter.WriteStartElement(LeadTimeCode.SerializationName);
			{
				myXmlTextWriter.WriteStartElement("ID");
				myXmlTextWriter.WriteString(this.ID.ToString());
				myXmlTextWriter.WriteEndElement();

				if (!String.IsNullOrEmpty(this.Code))
				{
					myXmlTextWriter.WriteStartElement("Code");
					myXmlTextWriter.WriteString(this.Code);
					myXmlTextWriter.WriteEndElement();
				}
			
				if (!String.IsNullOrEmpty(this.Description))
				{
					myXmlTextWriter.WriteStartElement("Description");
					myXmlTextWriter.WriteString(this.Description);
					myXmlTextWriter.WriteEndElement();
				}

				myXmlTextWriter.WriteStartElement("LeadTime");
				myXmlTextWriter.WriteString(this.LeadTime.ToString());
				myXmlTextWriter.WriteEndElement();

                if (this.LeadTimeType > 0)
                {
                    myXmlTextWriter.WriteStartElement("LeadTimeType");
                    myXmlTextWriter.WriteString(this.LeadTimeType.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Null or empty text is a no-op; malformed XML throws from LoadXml before any property
		/// changes.
		/// </summary>
		public void LoadSerialization(String xml)
		{
			if (String.IsNullOrEmpty(xml))
			{
				return;
			}

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(xml);
			this.LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Only element children are matched by name, and unknown names are ignored, so loading
		/// into an object that already holds data merges with it instead of resetting it.
		/// </summary>
		public void LoadSerialization(XmlNode rootNode)
		{
			if (rootNode == null)
			{
				return;
			}

			Guid newGuid;
			foreach (XmlNode oXMLReader in rootNode.ChildNodes)
			{
				if (oXMLReader.NodeType != XmlNodeType.Element)
				{
					continue;
				}

				switch (oXMLReader.Name)
				{
					case "ID":
						// Here continue moves on to the next child node, so an unreadable ID keeps
						// the old value and the other elements still load.
						if (!Guid.TryParse(oXMLReader.InnerText, out newGuid))
						{
							continue;
						}
						this.ID = newGuid;
						break;
					case "Code":
						this.Code = oXMLReader.InnerText;
						break;
					case "Description":
						this.Description = oXMLReader.InnerText;
						break;
					case "LeadTime":
						// TryParse keeps bad text from throwing: "abc" leaves LeadTime at its
						// previous value, while "12" sets it to 12.
						if (int.TryParse(oXMLReader.InnerText, out int iLeadTime))
						{
							this.LeadTime = iLeadTime;
						}
						break;
					case "LeadTimeType":
						if(int.TryParse(oXMLReader.InnerText, out int iLeadTimeType))
						{
							this.LeadTimeType = iLeadTimeType;
						}
						break;
				}
			}
		}

        /// <summary>
        /// Writes the version first, then ID, Code, Description, LeadTime and LeadTimeType;
        /// LoadBinarySerialization reads the same sequence with matching optimized and plain calls,
        /// so any change here needs the same change there.
        /// </summary>
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            writer.WriteOptimized(LeadTimeCode.m_iBinarySerializeVersion);

            writer.WriteOptimized(this.ID);
            writer.Write(this.Code);
            writer.Write(this.Description);
            writer.WriteOptimized(this.LeadTime);
            writer.WriteOptimized(this.LeadTimeType);

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            // A stream written under another version number throws at once, before any field is
            // read.
            if (reader.ReadOptimizedInt16() != LeadTimeCode.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            this.ID = reader.ReadOptimizedGuid();
            this.Code = reader.ReadString();
            this.Description = reader.ReadString();
            this.LeadTime = reader.ReadOptimizedInt32();
            this.LeadTimeType = reader.ReadOptimizedInt32();

            // The reader is closed only on a top-level load; when a parent drives the load it
            // stays open so later items can be read from the same stream.
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        public const String SerializationName = "LeadTimeCode";
        private const short m_iBinarySerializeVersion = 1;
    }

    public class LeadTimeCodeList : WELLERIABinarySerializationList<LeadTimeCode>
	{
        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
            }
            return myStringBuilder.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // An empty list still writes an empty LeadTimeCodeList element, which loads back as no
            // items.
            myXmlTextWriter.WriteStartElement(LeadTimeCodeList.SerializationName);
            // Serialize each LeadTime inside the list.
            foreach (LeadTimeCode oLeadTimeCode in this)
            {
                oLeadTimeCode.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(String xml)
        {
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            LoadSerialization(doc.DocumentElement);
        }



        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            foreach (XmlNode oXMLReader in rootNode.ChildNodes)
            {
                // Only LeadTimeCode children become items; the list is not cleared first, so each
                // load appends to what is already there.
                if (oXMLReader.NodeType != XmlNodeType.Element || oXMLReader.Name != LeadTimeCode.SerializationName)
                {
                    continue;
                }
                LeadTimeCode oLeadTimeCode = new LeadTimeCode();
                oLeadTimeCode.LoadSerialization(oXMLReader);
                Add(oLeadTimeCode);
            }
        }

        protected override short BinarySerializeVersion
        {
            get { return LeadTimeCodeList.m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(LeadTimeCode); }
        }

        public const string SerializationName = "LeadTimeCodeList";
        private const short m_iBinarySerializeVersion = 1;
    }

    /// <summary>
    /// Summary description for SynchronizationTable
    /// </summary>
    public class SynchronizationTable
    {
        public const string SerializationName = "SynchronizationTable";

        public const int SerializationVersion = 1;

        /// <summary>
        /// Clones the given SynchronizationTable
        /// </summary>
        public SynchronizationTable Clone(SynchronizationTable originalTable)
        {
            SynchronizationTable newTable = new SynchronizationTable();

            newTable.TableType = originalTable.TableType;
            newTable.LastModified = originalTable.LastModified;

            return newTable;
        }

        public LocalSynchronizationTableType TableType
        {
            get;
            set;
        }

        public DateTime LastModified
        {
            get;
            set;
        }

        public String GetSerialization()
        {
            StringBuilder myStringBuilder = new StringBuilder();
            using (XmlWriter myXmlTextWriter = XmlWriter.Create(myStringBuilder, XmlSettingHelper.GetSettings()))
            {
                this.GetSerialization(myXmlTextWriter);
                myXmlTextWriter.Flush();
            }
            return myStringBuilder.ToString();
        }

        public void GetSerialization(XmlWriter xmlWriter)
        {
            IFormatProvider provider = CultureInfo.InvariantCulture;
            xmlWriter.WriteStartElement(SerializationName);
            xmlWriter.WriteStartElement("TableType");
            // The enum is stored as its integer value, for example a member whose value is 3 is
            // written as "3".
            xmlWriter.WriteString(Convert.ToInt32(this.TableType).ToString());
            xmlWriter.WriteEndElement();

            xmlWriter.WriteStartElement("LastModified");
            // Invariant formatting keeps the text the same under any thread culture; this general
            // format keeps whole seconds only, so milliseconds and the DateTime kind are lost on
            // reload.
            xmlWriter.WriteString(this.LastModified.ToString(provider));
            xmlWriter.WriteEndElement();
            xmlWriter.WriteEndElement();
        }

        public void LoadSerialization(String xml)
        {
            if (String.IsNullOrEmpty(xml))
            {
                return;
            }

            XmlDocument doc = new XmlDocument();
            doc.LoadXml(xml);
            this.LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null)
            {
                return;
            }

            IFormatProvider provider = CultureInfo.InvariantCulture;

            foreach (XmlNode oXMLReader in rootNode.ChildNodes)
            {
                if (oXMLReader.NodeType != XmlNodeType.Element)
                {
                    continue;
                }
                switch (oXMLReader.Name)
                {
                    case "TableType":
                        // Non-numeric text throws FormatException; the cast does not check that
                        // the number is a defined member of the enum.
                        this.TableType = (LocalSynchronizationTableType)Convert.ToInt32(oXMLReader.InnerText);
                        break;
                    case "LastModified":
                        // Parsed with the same invariant culture the writer used, so a value
                        // written on one machine reads back the same on another.
                        this.LastModified = Convert.ToDateTime(oXMLReader.InnerText, provider);
                        break;
                }
            }
        }
    }
}
