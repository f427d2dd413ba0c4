/*
 * Holds the descriptive fields of an opportunity (IDs, segment and project attributes, order type
 * and account status) and moves them through two formats. In the XML format each property becomes
 * a child element of an "Opportunity" root, with its value in a single "Value" attribute.
 * LoadSerialization looks those elements up by name and leaves a property unchanged when its
 * element is absent. The binary format writes a version number and then every property in a fixed
 * order, and LoadBinarySerialization must read them back in exactly that order. Equality is
 * decided by the ID string alone.
 */
using System;
using System.Xml;
using System.IO;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// Summary description for Opportunity.
	/// </summary>
	public class Opportunity : WELLERIABinarySerialization
	{
		/// <summary>
		/// LoadBinarySerialization rejects any stream whose leading version differs from this
		/// value, so changing the binary field order or the field set means changing this number on
		/// both sides.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		// private structure
		private string m_sID = "-1";
		/// <summary>
		/// String fields start empty rather than null, so a fresh instance, or one loaded from XML
		/// that lacks an element, still carries "" for that property.
		/// </summary>
		private string m_sDescription = "";
		private string m_sMarketSegment = "";
		private string m_sBusinessSegment = "";
		/// <summary>
		/// -1 marks a customer that has not been set; LoadSerialization keeps it when the
		/// CustomerID element is missing or its Value is empty.
		/// </summary>
		private int    m_iCustomerID = -1;
		private string m_sBuildingType = "";
		private string m_sDeliveryType = "";		
		private string m_sFundingType = "";
		private string m_sNewFloorArea = "";
		private string m_sProjectType = "";
		private string m_sStructureHeight = "";

		/// <summary>
		/// Constructor
		/// </summary>
		public Opportunity()
		{
			// Set properties
			OrderType = -1;
		}

		/// <summary>
		/// Opportunity ID of the Opportunity
		/// </summary>
		public string ID
		{
			// The ID is kept as text, so "-1" is the unset value, and Equals compares this string
			// directly.
			get { return m_sID; }
			set { m_sID = value; }
		}

		/// <summary>
		/// Name of the Opportunity.
		/// </summary>
		public string Description
		{
			get { return m_sDescription; }
			set { m_sDescription = value; }
		}

		/// <summary>
		/// Customer ID of the cusotmer.
		/// </summary>
		public int CustomerID
		{
			set { m_iCustomerID = value; }
			get { return m_iCustomerID; }
		}

		/// <summary>
		/// This and the following string properties are stored and serialized verbatim, with no
		/// validation or normalization.
		/// </summary>
		public string MarketSegment
		{
			get { return m_sMarketSegment; }
			set { m_sMarketSegment = value; }
		}

        public string BusinessSegment
		{
            get { return m_sBusinessSegment; }
            set { m_sBusinessSegment = value; }
		}

		public string BuildingType
		{
			get { return m_sBuildingType; }
			set { m_sBuildingType = value; }
		}

		public string DeliveryType
		{
			get { return m_sDeliveryType; }
			set { m_sDeliveryType = value; }
		}

		public string FundingType
		{
			get { return m_sFundingType; }
			set { m_sFundingType = value; }
		}

		public string NewFloorArea
		{
			get { return m_sNewFloorArea; }
			set { m_sNewFloorArea = value; }
		}

		public string ProjectType
		{
			get { return m_sProjectType; }
			set { m_sProjectType = value; }
		}

		public string StructureHeight
		{
			get { return m_sStructureHeight; }
			set { m_sStructureHeight = value; }
		}

		/// <summary>
		/// The constructor sets this to -1; it round-trips as decimal text in XML and as an Int32
		/// in binary.
		/// </summary>
		public int OrderType { get; set; }

		/// <summary>
		/// Has no initializer, so it stays null until assigned or loaded.
		/// </summary>
		public string AccountStatus { get; set; }

		/// <summary>
		/// Serializes the Opportunity Information
		/// </summary>
		public string GetSerialization()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			// The writer writes into sb, so nothing in sb is complete until the writer is flushed
			// and closed at the end of the method.
			System.Xml.XmlWriter xmlWriter = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			// Every child below carries its value in one "Value" attribute; GetAttrValue reads
			// attribute index 0 back, so no other attribute may be placed before it.
			xmlWriter.WriteStartElement("Opportunity");
			
			//Opportunity Number
			xmlWriter.WriteStartElement("ID", null);
			xmlWriter.WriteAttributeString("Value", this.ID.ToString());
			xmlWriter.WriteEndElement();

			//Opportunity Name
			xmlWriter.WriteStartElement("Description", null);
			xmlWriter.WriteAttributeString("Value", this.Description);
			xmlWriter.WriteEndElement();

			//Customer ID
			xmlWriter.WriteStartElement("CustomerID", null);
			// Written as decimal text; LoadSerialization turns it back into a number with
			// int.Parse.
			xmlWriter.WriteAttributeString("Value", this.CustomerID.ToString());
			xmlWriter.WriteEndElement();

			//Market Segment
			xmlWriter.WriteStartElement("MarketSegment", null);
			xmlWriter.WriteAttributeString("Value", this.MarketSegment);
			xmlWriter.WriteEndElement();

			//Business Segment
			xmlWriter.WriteStartElement("BusinessSegment", null);
			xmlWriter.WriteAttributeString("Value", this.BusinessSegment);
			xmlWriter.WriteEndElement();

			//Building Type
			xmlWriter.WriteStartElement("BuildingType", null);
			xmlWriter.WriteAttributeString("Value", this.BuildingType);
			xmlWriter.WriteEndElement();

			//Delivery Type
			xmlWriter.WriteStartElement("DeliveryType", null);
			xmlWriter.WriteAttributeString("Value", this.DeliveryType);
			xmlWriter.WriteEndElement();

			//Funding Type
			xmlWriter.WriteStartElement("FundingType", null);
			xmlWriter.WriteAttributeString("Value", this.FundingType);
			xmlWriter.WriteEndElement();

			//New Floor Area
			xmlWriter.WriteStartElement("NewFloorArea", null);
			xmlWriter.WriteAttributeString("Value", this.NewFloorArea);
			xmlWriter.WriteEndElement();

			//Project Type
			xmlWriter.WriteStartElement("ProjectType", null);
			xmlWriter.WriteAttributeString("Value", this.ProjectType);
			xmlWriter.WriteEndElement();

			//Structure Height
			xmlWriter.WriteStartElement("StructureHeight", null);
			xmlWriter.WriteAttributeString("Value", this.StructureHeight);
			xmlWriter.WriteEndElement();

			//Order Type
			xmlWriter.WriteStartElement("ordertype", null);
			xmlWriter.WriteAttributeString("Value", this.OrderType.ToString());
			xmlWriter.WriteEndElement();

			// The element names "ordertype" and "accountstatus" are lowercase, unlike the others,
			// and must match the names LoadSerialization selects.
			xmlWriter.WriteStartElement("accountstatus", null);
			xmlWriter.WriteAttributeString("Value", this.AccountStatus);
			xmlWriter.WriteEndElement();

			xmlWriter.WriteEndElement();

			// Flush pushes any buffered output into sb before sb.ToString() reads it.
			xmlWriter.Flush();
			xmlWriter.Close();

			return sb.ToString();
		}

		/// <summary>
		/// De-Serialize the opportunity information.
		/// </summary>
		/// <param name="Serialization"></param>
		/// <returns></returns>
		public bool LoadSerialization(string Serialization)
		{
			System.Xml.XmlDocument xmldoc = new System.Xml.XmlDocument();
			// LoadXml throws an XmlException on malformed text, before any property is changed.
			xmldoc.LoadXml(Serialization);

			// The root element's name is not checked; only its direct children with the expected
			// names are used.
			System.Xml.XmlElement xmlElement = xmldoc.DocumentElement;
			System.Xml.XmlNode node = xmlElement.SelectSingleNode("ID");
			if (node != null)
				this.ID = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("Description");
			if (node != null)
				this.Description = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("CustomerID");
			if (node != null)
			{
				string attribValue = GetAttrValue(node, 0);
				// An empty Value keeps the current CustomerID; text that is not an integer makes
				// int.Parse throw, after the ID and Description have already been assigned.
				if (attribValue.Length > 0)
					this.CustomerID = int.Parse(attribValue);
			}
			node = xmlElement.SelectSingleNode("MarketSegment");
			if (node != null)
				this.MarketSegment = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("BusinessSegment");
			if (node != null)
				this.BusinessSegment = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("BuildingType");
			if (node != null)
				this.BuildingType = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("DeliveryType");
			if (node != null)
				this.DeliveryType = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("FundingType");
			if (node != null)
				this.FundingType = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("NewFloorArea");
			if (node != null)
				this.NewFloorArea = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("ProjectType");
			if (node != null)
				this.ProjectType = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("StructureHeight");
			if (node != null)
				this.StructureHeight = GetAttrValue(node, 0);

			node = xmlElement.SelectSingleNode("ordertype");
			if (node != null)
			{
				// Same rule as CustomerID: an empty Value keeps the current OrderType, and
				// non-numeric text throws.
				string attribValue = GetAttrValue(node, 0);
				if (attribValue.Length > 0)
					this.OrderType = int.Parse(attribValue);
			}

			node = xmlElement.SelectSingleNode("accountstatus");
			if (node != null)
				this.AccountStatus = GetAttrValue(node, 0);

			// The method returns true whenever it completes; problems with the input surface as
			// exceptions instead.
			return true;
		}

		/// <summary>
		/// Gets the attribute value for a particular node.
		/// </summary>
		/// <param name="node"></param>
		/// <param name="Count"></param>
		/// <returns></returns>
		private string GetAttrValue(System.Xml.XmlNode node, int Count) 
		{
			// Callers pass 0 as Count, so the first attribute of the node is used; a node with no
			// attributes yields null.
			System.Xml.XmlNamedNodeMap xmlNamedNodeMap = node.Attributes;
			if (xmlNamedNodeMap.Count > 0)			
				return xmlNamedNodeMap.Item(Count).Value;
			else
				return null;
		}


		/// <summary>
		/// Returns the description.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// Description serves as the display text, for example when an instance is shown in a
			// list.
			return this.Description;
		}

		/// <summary>
		/// Checks if a given opportunity is the same as the above.
		/// </summary>
		/// <param name="obj"></param>
		/// <returns></returns>
		public override bool Equals(object obj)
		{
			//if the objs are not the same type then they are not equal.
			if (!(obj is Opportunity))
				return false;
			// Two instances with the same ID text are equal even when every other field differs,
			// so two unset instances with ID "-1" compare equal.
			return ((Opportunity)obj).ID == this.ID;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode ();
		}


		// ======================
		// Serialization
		// ======================
		/// <summary>
		/// Writes a binary serialization of this object for quicker transfer over networks.
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="CalledFromParent"></param>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// properties
			writer.WriteOptimized(m_iBinarySerializeVersion);
			// This write order (CustomerID, Description, ID, then the segment and project strings,
			// OrderType, AccountStatus) is the wire format, and LoadBinarySerialization reads the
			// fields back in exactly this sequence.
			writer.Write(this.CustomerID);
			writer.Write( this.Description);
			writer.Write(this.ID);
			writer.Write(this.MarketSegment);
			writer.Write(this.BusinessSegment);
			writer.Write(this.BuildingType);
			writer.Write(this.DeliveryType);
			writer.Write(this.FundingType);
			writer.Write(this.NewFloorArea);
			writer.Write(this.ProjectType);
			writer.Write(this.StructureHeight);
			writer.Write(this.OrderType);
			writer.Write(this.AccountStatus);

			// CalledFromParent is handed to ReturnData, so a parent that is serializing this
			// object as one of its parts controls how the writer's data is returned.
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Populates instance from serialized binary data instead of XML.
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="CalledFromParent"></param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// The version read first must equal m_iBinarySerializeVersion; otherwise loading stops
			// with an exception before any property is changed.
			if( reader.ReadOptimizedInt16() != m_iBinarySerializeVersion )
				throw new System.Exception(SerializationReader.GetVersionMismatchMessage());

			// properties
			this.CustomerID = reader.ReadInt32();
			this.Description = reader.ReadString();
			this.ID = reader.ReadString();
			this.MarketSegment = reader.ReadString();
			this.BusinessSegment = reader.ReadString();
			this.BuildingType = reader.ReadString();
			this.DeliveryType = reader.ReadString();
			this.FundingType = reader.ReadString();
			this.NewFloorArea = reader.ReadString();
			this.ProjectType = reader.ReadString();
			this.StructureHeight = reader.ReadString();
			this.OrderType = reader.ReadInt32();
			this.AccountStatus = reader.ReadString();
			// The reader is closed only when this object was loaded on its own; a parent keeps it
			// open to go on reading its own later fields.
			if(!CalledFromParent)
				reader.Close();
		}
	}
}
