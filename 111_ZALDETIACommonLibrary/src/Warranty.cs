/*
 * Represents one warranty record: numeric ID, code, name and two flags. It can be filled from a
 * database row, an XML fragment or a versioned binary stream, and written back out as XML or
 * binary. Each XML and binary pair keeps one set of element names or one field order that its load
 * side depends on. The list class nests each warranty's XML fragment under its own root.
 */
using System;
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Xml;


namespace ZALDETIA.CommonLibrary
	{
	public class Warranty : WELLERIABinarySerialization
		{
		private const short m_iBinarySerializeVersion = 1;

		public int ID
			{ get; set; } = 0;
		
		public string Code
			{ get; set; }

		public string Name
			{ get; set; }

		public bool ForAllClients
			{ get; set; } = false;

		public bool Deleted
			{ get; set; } = false;

		/// <summary>
		/// Returns Name, or an empty string when Name is null, so display code never receives null.
		/// </summary>
		public override string ToString() => (this.Name is {} name) ? name : string.Empty;

        /// <summary>
        /// A null reader is ignored. Columns are read by name, and a DBNull column leaves its
        /// property as it was; on a fresh object that means ID stays 0 and both flags stay false.
        /// </summary>
        public void SetData(System.Data.Common.DbDataReader DbReader)
			{
			if (DbReader == null)
				return;

			// ========== WARRANTYID ==========
			if (DbReader["WarrantyID"] != System.DBNull.Value)
				ID = Convert.ToInt32(DbReader["WarrantyID"]);

			// ========== CODE ==========
			if (DbReader["Code"] != System.DBNull.Value)
				Code = DbReader["Code"].ToString();

			// ========== NAME ==========
			if (DbReader["Name"] != System.DBNull.Value)
				Name = DbReader["Name"].ToString();

			// ========== FORALLCLIENTS ==========
			if (DbReader["ForAllClients"] != System.DBNull.Value)
				ForAllClients = Convert.ToBoolean(DbReader["ForAllClients"]);

			// ========== DELETED ==========
			if (DbReader["Deleted"] != System.DBNull.Value)
				Deleted = Convert.ToBoolean(DbReader["Deleted"]);
			}

		/// <summary>
		/// XmlWriter.WriteString with a null Code or Name writes an empty element, so loading it
		/// back gives an empty string, not null.
		/// </summary>
		public string GetSerialization()
            {
			var sb = new System.Text.StringBuilder();

			var settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;

			var xml = XmlWriter.Create(sb, settings);
			IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

			xml.WriteStartElement("Warranty");

			// ========== ID ==========
			xml.WriteStartElement("ID"); xml.WriteString(ID.ToString()); xml.WriteEndElement();

			// ========== CODE ==========
			xml.WriteStartElement("Code"); xml.WriteString(Code); xml.WriteEndElement();

			// ========== NAME ==========
			xml.WriteStartElement("Name"); xml.WriteString(Name); xml.WriteEndElement();

			// ========== FORALLCLIENTS ==========
			xml.WriteStartElement("ForAllClients"); xml.WriteString(ForAllClients.ToString()); xml.WriteEndElement();

			// ========== DELETED ==========
			xml.WriteStartElement("Deleted"); xml.WriteString(Deleted.ToString()); xml.WriteEndElement();

			// End our XML section.
			xml.WriteEndElement();

			xml.Flush();
			xml.Close();

			return sb.ToString();
			}

		public void LoadSerialization(string serialization)
			{
			// Null or empty input leaves the object unchanged, instead of letting LoadXml fail.
			if (string.IsNullOrEmpty(serialization))
				return;

			// Parse the XML information.
			var xml = new XmlDocument();
			xml.LoadXml(serialization);

			LoadSerialization(xml.DocumentElement);
			}

		public void LoadSerialization(XmlNode Root)
			{
			IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

			// Grab all our values.
			// ========== ID ==========
			XmlNode nodeTemp = Root.SelectSingleNode("ID");
			// ID, Code and Name are read without a null check, so those elements must be present.
			// Convert.ToInt32 throws FormatException on non-numeric ID text.
			ID = Convert.ToInt32(nodeTemp.InnerText);

			// ========== Code ==========
			nodeTemp = Root.SelectSingleNode("Code");
			Code = nodeTemp.InnerText;

			// ========== Name ==========
			nodeTemp = Root.SelectSingleNode("Name");
			Name = nodeTemp.InnerText;

			// ========== FORALLCLIENTS ==========
			nodeTemp = Root.SelectSingleNode("ForAllClients");
			// Convert.ToBoolean accepts "True" or "false" in any letter case and throws on other
			// text; a missing element keeps the current flag.
			if (nodeTemp != null)
				ForAllClients = Convert.ToBoolean(nodeTemp.InnerText);

			// ========== DELETED ==========
			nodeTemp = Root.SelectSingleNode("Deleted");
			if (nodeTemp != null)
				Deleted = Convert.ToBoolean(nodeTemp.InnerText);
			}

		/// <summary>
		/// Writes the version, then the five values in exactly the order LoadBinarySerialization
		/// reads them back.
		/// </summary>
		protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
			{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.WriteOptimized(this.ID);
			writer.Write(this.Code);
			writer.Write(this.Name);
			writer.Write(this.ForAllClients);
			writer.Write(this.Deleted);

			return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
			}

		protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
			{
			short iBinarySerializeVersion = reader.ReadOptimizedInt16();
			// A version other than 1 throws before any property is assigned.
			if (iBinarySerializeVersion != m_iBinarySerializeVersion)
				throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

			this.ID = reader.ReadOptimizedInt32();
			this.Code = reader.ReadString();
			this.Name = reader.ReadString();
			this.ForAllClients = reader.ReadBoolean();
			this.Deleted = reader.ReadBoolean();

			// The reader is left open for the caller when CalledFromParent is true.
			if (!CalledFromParent)
				reader.Close();
			}


		}
	}
