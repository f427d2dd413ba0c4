/*
 * Holds a client's shipping address, two tax values, a tax ID, five fixed extra text fields, a
 * name-value list of further extra fields, an adjustment factor, a drop number and a shipping
 * branch name, and converts them to and from two formats. GetSerialization and the two
 * LoadSerialization overloads round-trip the data as XML under a clientshipinfo root, with numbers
 * written in the invariant culture. GetBinarySerialization and LoadBinarySerialization override
 * the base class to write and read the same fields as a versioned binary stream, and the two must
 * keep one field order. The nested extra-field list is serialized by its own methods inside both
 * formats.
 */
using System;
using System.Xml;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// This objects holds shipping information about a client.
	/// </summary>
	public class ClientShippingInfo : WELLERIABinarySerialization
	{
		#region member variables

		/// <summary>
		/// Written first in the binary stream and compared on load; any other value makes
		/// LoadBinarySerialization throw, so it must change whenever the binary field set or order
		/// changes.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;
		private string              sName;
		private string              sCity;
		private string              sZip;
		private string              sState;
		private string              sCountry;
		private double              dTax1;
		private double              dTax2;
		private string              sTaxID;
		private string              sExtraField1;
		private string              sExtraField2;
		private string              sExtraField3;
		private string              sExtraField4;
		private string              sExtraField5;
		/// <summary>
		/// Both serializers call methods on this list directly, so it must not be null; setting
		/// ExtraFields to null makes either serializer throw a NullReferenceException.
		/// </summary>
		private NameValue.clsNameValueList  alExtraFields;
		private float				m_fAdjustmentFactor;
		private string				m_sDropNumber;
		private string				m_sShippingBranchName;
		#endregion

		#region constructors
		/// <summary>
		/// Clientshippingobject constructor
		/// </summary>
		public ClientShippingInfo()
		{
			// Strings start empty and the extra-field list is created here, so a freshly built
			// object can be serialized without any null field.
			sName					= "";
			sCity					= "";
			sZip					= "";
			sState					= "";
			sCountry				= "";
			dTax1					= 0.0;
			dTax2					= 0.0;
			sTaxID					= "";
			sExtraField1			= "";
			sExtraField2			= "";
			sExtraField3			= "";
			sExtraField4			= "";
			sExtraField5			= "";
			alExtraFields			= new NameValue.clsNameValueList();
			m_fAdjustmentFactor		= 0;
			m_sDropNumber			= "";
			m_sShippingBranchName	= string.Empty;

		}
		#endregion

		#region public methods and properties
		/// <summary>
		/// Name property
		/// </summary>
		public string Name { get {return sName; } set {sName=value;}}

		/// <summary>
		/// City property
		/// </summary>
		public string City { get {return sCity; } set {sCity=value;}}

		/// <summary>
		/// Zip property
		/// </summary>
		public string Zip { get {return sZip; } set {sZip=value;}}

		/// <summary>
		/// State property
		/// </summary>
		public string State { get {return sState; } set {sState=value;}}

		/// <summary>
		/// Country property
		/// </summary>
		public string Country { get {return sCountry; } set {sCountry=value;}}

		/// <summary>
		/// Tax1 property
		/// </summary>
		public double Tax1 { get {return dTax1; } set {dTax1=value;}}

		/// <summary>
		/// Tax2 property
		/// </summary>
		public double Tax2 { get {return dTax2; } set {dTax2=value;}}

		/// <summary>
		/// TaxID property
		/// </summary>
		public string TaxID { get {return sTaxID; } set {sTaxID=value;}}

		/// <summary>
		/// ExtraField property
		/// </summary>
		public NameValue.clsNameValueList ExtraFields { get {return alExtraFields; } set {alExtraFields=value;}}

		/// <summary>
		/// ExtraField1 property
		/// </summary>
		public string ExtraField1 { get {return sExtraField1; } set {sExtraField1=value;}}

		/// <summary>
		/// ExtraField2 property
		/// </summary>
		public string ExtraField2 { get {return sExtraField2; } set {sExtraField2=value;}}

		/// <summary>
		/// ExtraField3 property
		/// </summary>
		public string ExtraField3 { get {return sExtraField3; } set {sExtraField3=value;}}

		/// <summary>
		/// ExtraField4 property
		/// </summary>
		public string ExtraField4 { get {return sExtraField4; } set {sExtraField4=value;}}

		/// <summary>
		/// ExtraField5 property
		/// </summary>
		public string ExtraField5 { get {return sExtraField5; } set {sExtraField5=value;}}

		/// <summary>
		/// AdjustmentFactor property
		/// </summary>
		public float AdjustmentFactor { get {return m_fAdjustmentFactor; } set {m_fAdjustmentFactor=value;}}

		/// <summary>
		/// DropNumber property
		/// </summary>
		public string DropNumber {get { return m_sDropNumber; } set { m_sDropNumber = value; }}

		/// <summary>
		///  containg the name of the user's default shipping branch
		/// </summary>
		public string ShippingBranchName { get { return m_sShippingBranchName; } set { m_sShippingBranchName = value; } }

		/// <summary>
		/// Return a string containing an XML serialization of this object.
		/// </summary>
		/// <returns></returns>
		public string GetSerialization ()
		{
			// The writer sends its output into this StringBuilder, whose text is returned once the
			// writer has been flushed and closed.
			System.Text.StringBuilder sb=new System.Text.StringBuilder();
			XmlWriter xw = XmlWriter.Create( sb,  XmlSettingHelper.GetSettings());
			
			xw.WriteStartElement("clientshipinfo");
			xw.WriteStartElement("Name"); xw.WriteString(this.sName); xw.WriteEndElement();
			xw.WriteStartElement("City"); xw.WriteString(this.sCity); xw.WriteEndElement();
			xw.WriteStartElement("Country"); xw.WriteString(this.sCountry); xw.WriteEndElement();
			xw.WriteStartElement("State"); xw.WriteString(this.sState); xw.WriteEndElement();
			xw.WriteStartElement("TaxID");xw.WriteString(this.sTaxID); xw.WriteEndElement();
			xw.WriteStartElement("Zip"); xw.WriteString(this.sZip); xw.WriteEndElement();
			// The invariant culture keeps a period as the decimal separator, e.g. 0.075 is written
			// as "0.075" on any machine, which matches the invariant default that
			// LoadSerialization parses with.
			xw.WriteStartElement("Tax1"); xw.WriteString((this.dTax1).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("Tax2"); xw.WriteString((this.dTax2).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			// TaxID is written a second time here; LoadSerialization uses SelectSingleNode, which
			// takes the first TaxID element, and both copies carry the same value.
			xw.WriteStartElement("TaxID");xw.WriteString(this.sTaxID);xw.WriteEndElement();
			xw.WriteStartElement("ExtraField1"); xw.WriteString(this.sExtraField1);xw.WriteEndElement();
			xw.WriteStartElement("ExtraField2"); xw.WriteString(this.sExtraField2); xw.WriteEndElement();
			xw.WriteStartElement("ExtraField3"); xw.WriteString(this.sExtraField3); xw.WriteEndElement();
			xw.WriteStartElement("ExtraField4"); xw.WriteString(this.sExtraField4); xw.WriteEndElement();
			xw.WriteStartElement("ExtraField5"); xw.WriteString(this.sExtraField5); xw.WriteEndElement();
			// The list's own XML is stored as CDATA text, so its markup is not parsed as child
			// elements of this record and LoadSerialization gets it back whole through InnerText.
			xw.WriteStartElement("ExtraFields"); xw.WriteCData(alExtraFields.GetSerialization()); xw.WriteEndElement();
			// Unlike the other numbers this one is wrapped in CDATA; InnerText on load still
			// returns the plain number text for float.Parse.
			xw.WriteStartElement("AdjustmentFactor"); xw.WriteCData(this.AdjustmentFactor.ToString(CultureInfo.InvariantCulture)); xw.WriteEndElement();
			xw.WriteStartElement("DropNumber");xw.WriteString(this.DropNumber);xw.WriteEndElement();
			xw.WriteStartElement("ShippingBranchName"); xw.WriteString(this.ShippingBranchName); xw.WriteEndElement();
			// Closes the clientshipinfo root; no CultureInfo attribute is written, so reloading
			// this output always parses numbers with the invariant culture.
			xw.WriteEndElement();

			// Flush runs before sb is read so that no buffered output is missing from the returned
			// string.
			xw.Flush(); xw.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Load settings from XML
		/// </summary>
		/// <param name="serialization"></param>
		public void LoadSerialization(string serialization)
		{
			// Malformed text throws an XmlException here; otherwise the root element is handed to
			// the node overload.
			XmlDocument xmlDoc = new XmlDocument ();
			xmlDoc.LoadXml(serialization);
			
			this.LoadSerialization(xmlDoc.DocumentElement);
		}

		/// <summary>
		/// Load settings from XML
		/// </summary>
		/// <param name="node"></param>
		public void LoadSerialization(XmlNode node)
		{
			// Numbers are parsed with the invariant culture unless the root carries a CultureInfo
			// attribute naming another culture, e.g. CultureInfo="de-DE" makes "0,5" parse as 0.5.
			IFormatProvider ifp = CultureInfo.InvariantCulture;
			if (node.Attributes != null)
			{
				//if this is new serialization data, then there will be localization information
				XmlNode cultureNode = node.Attributes.GetNamedItem("CultureInfo");
				if (cultureNode != null)
				{
					ifp = new CultureInfo(cultureNode.Value,true);
				}
			}

			XmlNode xmlnode;

			// Every element read from here on, except ExtraFields, must exist: a missing one
			// leaves xmlnode null, the InnerText access throws a NullReferenceException, and
			// fields read before it stay changed.
			xmlnode = node.SelectSingleNode("City"); City = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("Country"); Country = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("Name"); Name = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("Zip"); this.Zip = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("State"); this.State = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("Tax1"); dTax1 = Double.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("Tax2"); dTax2 = Double.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("TaxID"); sTaxID = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ExtraField1"); sExtraField1 = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ExtraField2"); sExtraField2 = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ExtraField3"); sExtraField3 = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ExtraField4"); sExtraField4 = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ExtraField5"); sExtraField5 = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ExtraFields"); 
			
			// ExtraFields is the only optional element; when it is absent the current list is kept
			// unchanged.
			if (xmlnode != null)
			{
				alExtraFields.LoadSerialization(xmlnode.InnerText);
			}
			// InnerText of the CDATA section written by GetSerialization yields the bare number
			// text.
			xmlnode = node.SelectSingleNode("AdjustmentFactor"); AdjustmentFactor = float.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("DropNumber");DropNumber = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("ShippingBranchName");ShippingBranchName = xmlnode.InnerText;
		}

		protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
			// The version goes first so LoadBinarySerialization can reject a stream of another
			// version before reading any field.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			// Written as an object rather than a typed value; the loader casts the object read
			// back to float, so this write and that cast must stay paired, as must the WriteObject
			// calls for Tax1 and Tax2.
			writer.WriteObject(AdjustmentFactor);
			writer.Write(City);
			writer.Write(Country);
			writer.Write(DropNumber);
			writer.Write(ExtraField1);
			writer.Write(ExtraField2);
			writer.Write(ExtraField3);
			writer.Write(ExtraField4);
			writer.Write(ExtraField5);
			writer.Write(Name);
			writer.Write(this.State);
			writer.WriteObject(this.Tax1);
			writer.WriteObject(this.Tax2);
			writer.Write(TaxID);
			writer.Write(this.Zip);
			writer.Write(ShippingBranchName);
			// The nested list writes its data after all of this object's own fields, into the same
			// writer.
			this.ExtraFields.GetBinarySerialization(writer);

			return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
{
			// The version is read before any field, so on a mismatch the exception stops loading
			// with no field changed.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
			{
				throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());
			}
// Reads follow exactly the write order in GetBinarySerialization; the unboxing casts need a boxed
// float here and boxed doubles for Tax1 and Tax2, otherwise an InvalidCastException is thrown.
this.AdjustmentFactor = (float)reader.ReadObject();
			this.City = reader.ReadString();
			this.Country = reader.ReadString();
			this.DropNumber = reader.ReadString();
			this.ExtraField1 = reader.ReadString();
			this.ExtraField2 = reader.ReadString();
			this.ExtraField3 = reader.ReadString();
			this.ExtraField4 = reader.ReadString();
			this.ExtraField5 = reader.ReadString();
			this.Name = reader.ReadString();
			this.State = reader.ReadString();
			this.Tax1 = (double)reader.ReadObject();
			this.Tax2 = (double)reader.ReadObject();
			this.TaxID = reader.ReadString();
			this.Zip = reader.ReadString();
			this.ShippingBranchName = reader.ReadString();
			// The list continues reading from the same reader, starting where this object's own
			// fields end.
			this.ExtraFields.LoadBinarySerialization(reader);
			// The reader is closed only on a top-level load; with CalledFromParent true it stays
			// open so the caller can keep reading.
			if (CalledFromParent == false) { reader.Close(); }
}

		#endregion
	}
}
