/*
 * Models warranty lengths and the warranties attached to line items, along with lists of each.
 * Objects are filled from database rows through SetData and converted to and from XML text and a
 * versioned binary form. XML element names and binary field order are shared by each paired write
 * and load method, so they must change together. Lists build their XML by concatenating each
 * item's XML inside a root element. They load by creating one item per child node of the root and
 * appending it. LineItemWarrantyList adds helpers to copy itself and to add, remove or find
 * entries by warranty ID.
 */
using WeltaRia.WebCommon;
using System;
using System.Data.Common;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// One length option for a warranty, with its validity window, status and deleted flag.
	/// </summary>
	public class WarrantyLength : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

		public int ID { get; set; }
		public int WarrantyID { get; set; }
		public int Length { get; set; }
		public DateTime StartDate { get; set; }
		public DateTime StopDate { get; set; }
		public WarrantyStatus Status { get; set; }
		public bool Deleted { get; set; }

		/// <summary>
		/// Copies each column only when it is not DBNull, so a null column leaves the property at
		/// its previous value (the type default on a new object). A null reader does nothing.
		/// </summary>
		public void SetData(DbDataReader DbReader)
		{
			if (DbReader != null)	
			{
				if (DbReader["WarrantyLengthID"] != DBNull.Value)
				{ ID = Convert.ToInt32(DbReader["WarrantyLengthID"]); }

				if (DbReader["WarrantyID"] != DBNull.Value)
				{ WarrantyID = Convert.ToInt32(DbReader["WarrantyID"]); }

				if (DbReader["Length"] != DBNull.Value)
				{ Length = Convert.ToInt32(DbReader["Length"]); }

				if (DbReader["StartDate"] != DBNull.Value)
				{ StartDate = Convert.ToDateTime(DbReader["StartDate"]); }

				if (DbReader["StopDate"] != DBNull.Value)
				{ StopDate = Convert.ToDateTime(DbReader["StopDate"]); }

				if (DbReader["Status"] != DBNull.Value)
				{ Status = (WarrantyStatus)Convert.ToInt32(DbReader["Status"]); }

				if (DbReader["Deleted"] != DBNull.Value)
				{ Deleted = Convert.ToBoolean(DbReader["Deleted"]); }
			}
		}

		/// <summary>
		/// Dates equal to DateTime.MinValue are left out, so an unset date produces no element.
		/// Dates use the invariant culture, matching the culture LoadSerialization parses with.
		/// Status is written as its integer and Deleted as "True" or "False", which
		/// Convert.ToBoolean reads back.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder WarrantyLengthBuilder = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(WarrantyLengthBuilder, settings);
			IFormatProvider culture = CultureInfo.InvariantCulture;

			writer.WriteStartElement("WarrantyLength");
			writer.WriteStartElement("ID"); writer.WriteString(this.ID.ToString()); writer.WriteEndElement();
			writer.WriteStartElement("WarrantyID"); writer.WriteString(this.WarrantyID.ToString()); writer.WriteEndElement();
			writer.WriteStartElement("Length"); writer.WriteString(this.Length.ToString()); writer.WriteEndElement();			
			if (StartDate != DateTime.MinValue)
			{ writer.WriteStartElement("StartDate"); writer.WriteString(StartDate.ToString(culture)); writer.WriteEndElement(); }
			if (StopDate != DateTime.MinValue)
			{ writer.WriteStartElement("StopDate"); writer.WriteString(StopDate.ToString(culture)); writer.WriteEndElement(); }
			writer.WriteStartElement("Status"); writer.WriteString(Convert.ToInt32(Status).ToString()); writer.WriteEndElement(); 
			writer.WriteStartElement("Deleted"); writer.WriteString(Deleted.ToString()); writer.WriteEndElement();			
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return WarrantyLengthBuilder.ToString();
		}

		/// <summary>
		/// Null or empty input is ignored and leaves the object unchanged.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			if (!string.IsNullOrEmpty(serialization))
			{
				XmlDocument XMLDoc = new XmlDocument(); XMLDoc.LoadXml(serialization); LoadSerialization(XMLDoc.DocumentElement);
			}
		}

		/// <summary>
		/// ID, WarrantyID and Length must be present; for a missing one SelectSingleNode returns
		/// null and the InnerText access throws. Other elements are optional, and an absent one
		/// leaves its property unchanged.
		/// </summary>
		public void LoadSerialization(XmlNode Root)
		{
			IFormatProvider culture = CultureInfo.InvariantCulture; XmlNode tmpNode = Root.SelectSingleNode("ID");
			ID = Convert.ToInt32(tmpNode.InnerText);

			tmpNode = Root.SelectSingleNode("WarrantyID");
			WarrantyID = Convert.ToInt32(tmpNode.InnerText);

			tmpNode = Root.SelectSingleNode("Length");
			Length = Convert.ToInt32(tmpNode.InnerText);

			tmpNode = Root.SelectSingleNode("StartDate");
			if (tmpNode != null)
			{
				DateTime date;
				// If the text cannot be parsed, TryParse sets date to DateTime.MinValue, so the
				// property becomes MinValue rather than keeping its old value.
				DateTime.TryParse(tmpNode.InnerText, culture, DateTimeStyles.None, out date); StartDate = date;
			}
			tmpNode = Root.SelectSingleNode("StopDate");
			if (tmpNode != null)
			{
				DateTime date;
				// Same parse rule as StartDate: unreadable text yields DateTime.MinValue.
				DateTime.TryParse(tmpNode.InnerText, culture, DateTimeStyles.None, out date); StopDate = date;
			}

			tmpNode = Root.SelectSingleNode("Status");
			if (tmpNode != null)
			{ Status = (WarrantyStatus)Convert.ToInt32(tmpNode.InnerText); }

			tmpNode = Root.SelectSingleNode("Deleted");
			if (tmpNode != null)
			{ Deleted = Convert.ToBoolean(tmpNode.InnerText); }
		}

		/// <summary>
		/// Integers use the optimized encoding and dates the plain one; the load must use the
		/// matching Read call for each field in the same order, e.g. ReadOptimizedInt32 for every
		/// WriteOptimized int.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.WriteOptimized(this.ID);
			writer.WriteOptimized(this.WarrantyID);
			writer.WriteOptimized(this.Length);
			writer.Write(this.StartDate);
			writer.Write(this.StopDate);
			writer.WriteOptimized(Convert.ToInt32(Status));
			writer.Write(this.Deleted);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Reads the seven fields in write order after the version check, and closes the reader
		/// only for a top-level call.
		/// </summary>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short bSerializerVersion = reader.ReadOptimizedInt16();

			if (bSerializerVersion != m_iBinarySerializeVersion) { throw new Exception(SerializationReader.GetVersionMismatchMessage()); }
			this.ID = reader.ReadOptimizedInt32();
			this.WarrantyID = reader.ReadOptimizedInt32();
			this.Length = reader.ReadOptimizedInt32();
			this.StartDate = reader.ReadDateTime();
			this.StopDate = reader.ReadDateTime();
			this.Status = (WarrantyStatus)reader.ReadOptimizedInt32();
			this.Deleted = reader.ReadBoolean();

			if (!CalledFromParent)
			{ reader.Close(); }
		}
	}

	/// <summary>
	/// List of WarrantyLength items; it gives its version and item type to the generic base class
	/// through the two overrides below.
	/// </summary>
	public class WarrantyLengthList : WELLERIABinarySerializationList<WarrantyLength>
	{
		private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// Each item's XML is inserted raw inside the root; an empty list gives a root element with
		/// no children.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(sb, settings);

			writer.WriteStartElement("WarrantyLengthList");			
			foreach (WarrantyLength line in this) 
			{ writer.WriteRaw(line.GetSerialization()); }
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Items are appended to whatever the list already holds, since the list is not cleared
		/// first. Null or empty input does nothing.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			if (!string.IsNullOrEmpty(sXML))
			{
				XmlDocument xmlDoc = new XmlDocument();
				xmlDoc.LoadXml(sXML);

				foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
				{
					WarrantyLength wLength = new WarrantyLength();
					wLength.LoadSerialization(node);
					this.Add(wLength);
				}
			}
		}

		protected override short BinarySerializeVersion
		{ get { return m_iBinarySerializeVersion; } }

		protected override Type ChildObjectType
		{ get { return typeof(WarrantyLength); } }
	}

	/// <summary>
	/// A warranty attached to a line item, with the chosen length, a status, a payable flag, notes,
	/// an expiration date and a code.
	/// </summary>
	public class LineItemWarranty : WELLERIABinarySerialization
	{ 
		private const short m_iBinarySerializeVersion = 1;

		public LineItemWarranty() { }
		/// <summary>
		/// A null warranty leaves WarrantyID at 0 and Code null.
		/// </summary>
		public LineItemWarranty(Warranty oWarranty)
		{
			if (oWarranty != null)
			{ 
				this.WarrantyID = oWarranty.ID;
				this.Code = oWarranty.Code;				
			}
		}

		public int WarrantyID { get; set; }
		public int WarrantyLengthID { get; set; }
		public LineItemWarrantyStatus Status { get; set; }
		public bool Payable { get; set; }
		public string Notes { get; set; }
		public DateTime ExpirationDate { get; set; }
		/// <summary>
		/// Code can be set only within this class, by the constructor, SetData, Clone and the load
		/// methods.
		/// </summary>
		public string Code { get; private set; }

		/// <summary>
		/// Only Notes and ExpirationDate are checked for DBNull. The two ID columns, the status and
		/// Payable are converted directly, and Convert throws InvalidCastException on DBNull. Code
		/// goes through ToString, so a DBNull code becomes an empty string. The status comes from
		/// the column named WarrantyStatus.
		/// </summary>
		public void SetData(DbDataReader DbReader)
		{
			if (DbReader != null)
			{
				this.WarrantyID = Convert.ToInt32(DbReader["WarrantyID"]);
				this.WarrantyLengthID = Convert.ToInt32(DbReader["WarrantyLengthID"]);
				this.Status = (LineItemWarrantyStatus)Convert.ToInt32(DbReader["WarrantyStatus"]);
				this.Payable = Convert.ToBoolean(DbReader["Payable"]);
				if (DbReader["Notes"] != DBNull.Value)
				{ this.Notes = DbReader["Notes"].ToString(); }

				if (DbReader["ExpirationDate"] != DBNull.Value)
				{ this.ExpirationDate = Convert.ToDateTime(DbReader["ExpirationDate"]); }
								
				this.Code = DbReader["Code"].ToString(); 
			}
		}

		/// <summary>
		/// Copies all seven properties into a new object; the strings are immutable, so sharing
		/// them between copies is harmless.
		/// </summary>
		public LineItemWarranty Clone()
		{
			return new LineItemWarranty { WarrantyID = this.WarrantyID, WarrantyLengthID = this.WarrantyLengthID, Status = this.Status, Payable = this.Payable,
				Notes = this.Notes, ExpirationDate = this.ExpirationDate, Code = this.Code
			};
		}

		/// <summary>
		/// Notes and Code are omitted when null or empty, and ExpirationDate when it equals
		/// MinValue, matching the optional nodes in LoadSerialization.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder LineItemWarrantyBuilder = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(LineItemWarrantyBuilder, settings);
			IFormatProvider culture = CultureInfo.InvariantCulture;

			writer.WriteStartElement("LineItemWarranty");
			writer.WriteStartElement("WarrantyID"); writer.WriteString(this.WarrantyID.ToString()); writer.WriteEndElement();
			writer.WriteStartElement("WarrantyLengthID"); writer.WriteString(this.WarrantyLengthID.ToString()); writer.WriteEndElement();
			writer.WriteStartElement("Status"); writer.WriteString(Convert.ToInt32(this.Status).ToString()); writer.WriteEndElement();
			writer.WriteStartElement("Payable"); writer.WriteString(this.Payable.ToString()); writer.WriteEndElement();
			if (!string.IsNullOrEmpty(this.Notes))
			{ writer.WriteStartElement("Notes"); writer.WriteString(this.Notes); writer.WriteEndElement(); } 
			if (this.ExpirationDate != DateTime.MinValue)
			{ writer.WriteStartElement("ExpirationDate"); writer.WriteString(this.ExpirationDate.ToString(culture)); writer.WriteEndElement(); }	
			
			if (!string.IsNullOrEmpty(this.Code))
			{ writer.WriteStartElement("Code"); writer.WriteString(this.Code); writer.WriteEndElement(); }
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return LineItemWarrantyBuilder.ToString();
		}

		/// <summary>
		/// Input must be well-formed XML; null or empty text goes straight to LoadXml, which
		/// throws.
		/// </summary>
		public void LoadSerialization(string serialization)
		{
			XmlDocument XMLDoc = new XmlDocument(); XMLDoc.LoadXml(serialization); LoadSerialization(XMLDoc.DocumentElement);
		}

		/// <summary>
		/// WarrantyID and WarrantyLengthID are required and throw when missing; the remaining
		/// elements are optional and keep the current value when absent.
		/// </summary>
		public void LoadSerialization(XmlNode Root)
		{
			IFormatProvider culture = CultureInfo.InvariantCulture; XmlNode tmpNode = Root.SelectSingleNode("WarrantyID");
			this.WarrantyID = Convert.ToInt32(tmpNode.InnerText);

			tmpNode = Root.SelectSingleNode("WarrantyLengthID");
			this.WarrantyLengthID = Convert.ToInt32(tmpNode.InnerText);

			tmpNode = Root.SelectSingleNode("Status");
			if(tmpNode != null)
			{ this.Status = (LineItemWarrantyStatus)Convert.ToInt32(tmpNode.InnerText); }

			tmpNode = Root.SelectSingleNode("Payable");
			if(tmpNode != null)
			{ this.Payable = Convert.ToBoolean(tmpNode.InnerText); }

			tmpNode = Root.SelectSingleNode("Notes");
			if(tmpNode != null)
			{ this.Notes = tmpNode.InnerText; }

			tmpNode = Root.SelectSingleNode("ExpirationDate");
			if (tmpNode != null)
			{
				DateTime date;
				// Unparsable text sets ExpirationDate to DateTime.MinValue through TryParse's
				// failure result.
				DateTime.TryParse(tmpNode.InnerText, culture, DateTimeStyles.None, out date); ExpirationDate = date;
			}

			tmpNode = Root.SelectSingleNode("Code");
			if(tmpNode != null)
			{ this.Code = tmpNode.InnerText; }
		}


		/// <summary>
		/// Fields are written in the same slots LoadBinarySerialization reads, with Notes and Code
		/// as plain strings.
		/// </summary>
		protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.WriteOptimized(this.WarrantyID);
			writer.WriteOptimized(this.WarrantyLengthID);
			writer.WriteOptimized(Convert.ToInt32(Status));
			writer.Write(this.Payable);
			writer.Write(this.Notes);
			writer.Write(this.ExpirationDate);
			writer.Write(this.Code);
			return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Checks the version, reads the seven fields in write order, and leaves the reader open
		/// for nested calls.
		/// </summary>
		protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
		{
			short bSerializerVersion = reader.ReadOptimizedInt16();
			
			if (bSerializerVersion != m_iBinarySerializeVersion) { throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage()); }
			this.WarrantyID = reader.ReadOptimizedInt32();
			this.WarrantyLengthID = reader.ReadOptimizedInt32();
			this.Status = (LineItemWarrantyStatus)reader.ReadOptimizedInt32();
			this.Payable = reader.ReadBoolean();
			this.Notes = reader.ReadString();
			this.ExpirationDate = reader.ReadDateTime();
			this.Code = reader.ReadString();

			if (!CalledFromParent)
			{ reader.Close();}
		}
	}

	/// <summary>
	/// List of line-item warranties with helpers to copy it and to manage entries by warranty ID.
	/// </summary>
	public class LineItemWarrantyList : WELLERIABinarySerializationList<LineItemWarranty>
	{
		private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// Deep copy: each item is cloned, so edits to the copy's items never reach the original's.
		/// </summary>
		public LineItemWarrantyList Clone()
		{
			LineItemWarrantyList cloned = new LineItemWarrantyList();
			foreach(LineItemWarranty lItem in this)
			{ cloned.Add(lItem.Clone()); }

			return cloned; 
		}

		/// <summary>
		/// There is no duplicate check; adding an ID already present leaves two entries, which
		/// RemoveWarranty later deletes together.
		/// </summary>
		public void AddWarranty(int WarrantyID)
		{
			LineItemWarranty litem = new LineItemWarranty();
			litem.WarrantyID = WarrantyID;
			this.Add(litem);
		}

		public void AddWarranty(Warranty oWarranty)
		{
			LineItemWarranty litem = new LineItemWarranty(oWarranty); 
			this.Add(litem);
		}

		/// <summary>
		/// Walks backward so RemoveAt never shifts an index not yet visited, removing every entry
		/// with the ID. For IDs [5,7,5], removing 5 visits index 2, then 1, then 0, and leaves [7].
		/// </summary>
		public void RemoveWarranty(int WarrantyID)
		{
			for (int i = this.Count - 1; i >= 0; i--)
			{ if (this[i].WarrantyID == WarrantyID) { this.RemoveAt(i); } }
		}

		/// <summary>
		/// Linear scan that returns true at the first match and false for an empty list.
		/// </summary>
		public bool ContainsWarranty(int WarrantyID)
		{
			foreach(LineItemWarranty lItem in this)
			{ if (lItem.WarrantyID == WarrantyID) { return true; } }

			return false;
		}

		/// <summary>
		/// Concatenates each item's raw XML inside a single root element.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(sb, settings);

			writer.WriteStartElement("LineItemWarrantyList");			
			foreach (LineItemWarranty line in this) 
			{ writer.WriteRaw(line.GetSerialization()); }
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Appends one item per child of the root without clearing the list; the input must be
		/// non-empty, well-formed XML.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument xmlDoc = new XmlDocument(); xmlDoc.LoadXml(sXML); 
			
			foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
			{ 
				LineItemWarranty oLItemWarranty = new LineItemWarranty();
				oLItemWarranty.LoadSerialization(node); 
				this.Add(oLItemWarranty); 
			}
		}

		protected override short BinarySerializeVersion
		{ get { return m_iBinarySerializeVersion; } }

		protected override Type ChildObjectType
		{ get { return typeof(LineItemWarranty); } }
	}
}
