/*
 * Describes a tax code with city, county, state and other rates, surtax values, taxable defaults
 * and group names, and assigns each of the four rates to one of three numbered tax groups.
 * GetTotalTaxForGroup adds up the rates assigned to a requested group. ClientTaxCode converts
 * itself to and from XML and to and from a versioned binary stream. ClientTaxCodeList wraps many
 * codes in one ClientTaxCodeList XML root by reusing each code's own XML methods, while its binary
 * form comes from the generic base list class with the version and child type it supplies.
 */
using System;
using System.Xml;
using System.Text;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Members are numbered from 1, so the default value 0 of an unset group field is not a member
	/// and matches no group passed to GetTotalTaxForGroup.
	/// </summary>
	public enum ClientTaxCodeGroups : int {GroupOne=1,GroupTwo=2,GroupThree=3};

	/// <summary>
	/// This object stores data about a tax code.
	/// </summary>
	public class ClientTaxCode : WELLERIABinarySerialization
	{
		#region member variables
		/// <summary>
		/// Written first in the binary stream and compared on load; any other value makes
		/// LoadBinarySerialization throw.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// With no constructor, strings start null, numbers zero, and every group and
		/// taxable-default field holds its enum's zero value.
		/// </summary>
		private int						m_iID;
		private string					m_sName;
		private string					m_sCity;
		private string					m_sCounty;
		private string					m_sState;
		private double					m_dCityRate;
		private double					m_dCountyRate;
		private double					m_dStateRate;
		private double					m_dOtherRate;
		private string					m_sTaxExemptType;
		private Decimal				m_mSurTaxRate;
		private Decimal				m_mSurTaxLimit;
		private ClientTaxCodeGroups		m_eStateGroup;
		private ClientTaxCodeGroups		m_eCityGroup;
		private ClientTaxCodeGroups		m_eCountyGroup;
		private ClientTaxCodeGroups		m_eOtherGroup;
		private TaxCalculationTypes		m_eShippingTaxableDefault;
		private TaxCalculationTypes		m_eHandlingTaxableDefault;
		private TaxCalculationTypes		m_eMiscTaxableDefault;
		private string					m_sVendorID;
		/// <summary>
		/// Only stored and serialized in this class; GetTotalTaxForGroup does not read it.
		/// </summary>
		private bool					m_bGroupTwoMultiplicative;
		private string					m_sGroupOneName;
		private string					m_sGroupTwoName;

		#endregion
	
		#region accessors
		/// <summary>
		/// Returns Name, which is null on a code that has not been given or loaded one.
		/// </summary>
		public override string ToString ()
		{
			return m_sName;
		}
		
		/// <summary>
		/// ID
		/// </summary>
		public int ID {
			get {return m_iID;}
			set {m_iID = value;}
		}
		
		
		/// <summary>
		/// Name
		/// </summary>
		public string Name {
			get {return m_sName;}
			set {m_sName = value;}
		}
		
		
		/// <summary>
		/// City
		/// </summary>
		public string City {
			get {return m_sCity;}
			set {m_sCity = value;}
		}
		
		
		/// <summary>
		/// County
		/// </summary>
		public string County {
			get {return m_sCounty;}
			set {m_sCounty = value;}
		}
	
	
		/// <summary>
		/// State
		/// </summary>
		public string State {
			get {return m_sState;}
			set {m_sState = value;}
		}
	
	
		/// <summary>
		/// CityRate
		/// </summary>
		public double CityRate {
			get {return m_dCityRate;}
			set {m_dCityRate = value;}
		}
		
		
		/// <summary>
		/// CountyRate
		/// </summary>
		public double CountyRate {
			get {return m_dCountyRate;}
			set {m_dCountyRate = value;}
		}
		
		
		/// <summary>
		/// StateRate
		/// </summary>
		public double StateRate {
			get {return m_dStateRate;}
			set {m_dStateRate = value;}
		}
		
		
		/// <summary>
		/// OtherRate
		/// </summary>
		public double OtherRate {
			get {return m_dOtherRate;}
			set {m_dOtherRate = value;}
		}
		
		
		/// <summary>
		/// SurTaxRate
		/// </summary>
		public Decimal SurTaxRate {
			get {return m_mSurTaxRate;}
			set {m_mSurTaxRate = value;}
		}
		
		
		/// <summary>
		/// SurTaxLimit
		/// </summary>
		public Decimal SurTaxLimit {
			get {return m_mSurTaxLimit;}
			set {m_mSurTaxLimit = value;}
		}
	
	
		/// <summary>
		/// TaxExemptType
		/// </summary>
		public string TaxExemptType {
			get {return m_sTaxExemptType;}
			set {m_sTaxExemptType = value;}
		}
	
	
		/// <summary>
		/// StateGroup
		/// </summary>
		public ClientTaxCodeGroups StateGroup {
			get {return m_eStateGroup;}
			set {m_eStateGroup = value;}
		}
		
		
		/// <summary>
		/// CityGroup
		/// </summary>
		public ClientTaxCodeGroups CityGroup {
			get {return m_eCityGroup;}
			set {m_eCityGroup = value;}
		}
		
		
		/// <summary>
		/// CountyGroup
		/// </summary>
		public ClientTaxCodeGroups CountyGroup {
			get {return m_eCountyGroup;}
			set {m_eCountyGroup = value;}
		}
	
	
		/// <summary>
		/// OtherGroup
		/// </summary>
		public ClientTaxCodeGroups OtherGroup {
			get {return m_eOtherGroup;}
			set {m_eOtherGroup = value;}
		}
	
	
		/// <summary>
		/// ShippingTaxableDefault
		/// </summary>
		public TaxCalculationTypes ShippingTaxableDefault {
			get {return m_eShippingTaxableDefault;}
			set {m_eShippingTaxableDefault = value;}
		}
		
		
		/// <summary>
		/// HandlingTaxableDefault
		/// </summary>
		public TaxCalculationTypes HandlingTaxableDefault {
			get {return m_eHandlingTaxableDefault;}
			set {m_eHandlingTaxableDefault = value;}
		}
		
		
		/// <summary>
		/// MiscTaxableDefault
		/// </summary>
		public TaxCalculationTypes MiscTaxableDefault {
			get {return m_eMiscTaxableDefault;}
			set {m_eMiscTaxableDefault = value;}
		}
	
	
		/// <summary>
		/// VendorID
		/// </summary>
		public string VendorID {
			get {return m_sVendorID;}
			set {m_sVendorID = value;}
		}

		/// <summary>
		/// String to identify Tax Group Number 1
		/// </summary>
		public string GroupOneName {
			// The debugger steps over this getter instead of into it, as it does for the other two
			// getters marked the same way.
			[System.Diagnostics.DebuggerStepThrough]
			get {return m_sGroupOneName;}
			set {m_sGroupOneName = value;}
		}

		/// <summary>
		/// String to identify Tax Group Number 2
		/// </summary>
		public string GroupTwoName {
			[System.Diagnostics.DebuggerStepThrough]
			get {return m_sGroupTwoName;}
			set {m_sGroupTwoName = value;}
		}

		/// <summary>
		/// Boolean indicating whether sales taxes are added or multiplied by Tax Group Number Two
		/// </summary>
		public bool GroupTwoMultiplicative {
			[System.Diagnostics.DebuggerStepThrough]
			get {return m_bGroupTwoMultiplicative;}
			set {m_bGroupTwoMultiplicative = value;}
		}
		#endregion

		#region public methods

		/// <summary>
		/// Return a string containing an XML serialization of this object.
		/// </summary>
		/// <returns></returns>
		public string GetSerialization ()
		{
			// Output collects in the StringBuilder and is returned after the writer is flushed and
			// closed.
			System.Text.StringBuilder sb=new System.Text.StringBuilder();
			XmlWriter xw = XmlWriter.Create( sb,  XmlSettingHelper.GetSettings());
			
			xw.WriteStartElement("ClientTaxCode");
			// ID is formatted here and parsed on load with the current culture, unlike the rates,
			// which use the invariant culture.
			xw.WriteStartElement("ID"); xw.WriteString(this.ID.ToString()); xw.WriteEndElement();
			xw.WriteStartElement("Name"); xw.WriteString(this.Name); xw.WriteEndElement();
			xw.WriteStartElement("City"); xw.WriteString(this.City); xw.WriteEndElement();
			xw.WriteStartElement("County"); xw.WriteString(this.County); xw.WriteEndElement();
			xw.WriteStartElement("State"); xw.WriteString(this.State); xw.WriteEndElement();
			// Rates use the invariant culture, e.g. 0.0625 is written as "0.0625" regardless of
			// machine settings, matching LoadSerialization's default.
			xw.WriteStartElement("CityRate"); xw.WriteString((this.CityRate).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("CountyRate"); xw.WriteString((this.CountyRate).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("StateRate"); xw.WriteString((this.StateRate).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("OtherRate"); xw.WriteString((this.OtherRate).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("SurTaxRate"); xw.WriteString((this.SurTaxRate).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("SurTaxLimit"); xw.WriteString((this.SurTaxLimit).ToString(CultureInfo.InvariantCulture));xw.WriteEndElement();
			xw.WriteStartElement("TaxExemptType"); xw.WriteString(this.TaxExemptType); xw.WriteEndElement();
			// Enum values are stored as their integer, e.g. GroupTwo becomes "2"; the loader casts
			// the integer back, so renaming members keeps old data readable but renumbering them
			// changes its meaning.
			xw.WriteStartElement("StateGroup"); xw.WriteString(Convert.ToInt32(this.StateGroup).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("CityGroup"); xw.WriteString(Convert.ToInt32(this.CityGroup).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("CountyGroup"); xw.WriteString(Convert.ToInt32(this.CountyGroup).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("OtherGroup"); xw.WriteString(Convert.ToInt32(this.OtherGroup).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("ShippingTaxableDefault"); xw.WriteString(Convert.ToInt32(this.ShippingTaxableDefault).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("HandlingTaxableDefault"); xw.WriteString(Convert.ToInt32(this.HandlingTaxableDefault).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("MiscTaxableDefault"); xw.WriteString(Convert.ToInt32(this.MiscTaxableDefault).ToString()); xw.WriteEndElement();
			xw.WriteStartElement("VendorID"); xw.WriteString(this.VendorID); xw.WriteEndElement();

			xw.WriteStartElement("GroupOneName"); xw.WriteString(this.GroupOneName); xw.WriteEndElement();
			xw.WriteStartElement("GroupTwoName"); xw.WriteString(this.GroupTwoName); xw.WriteEndElement();
			// bool.ToString writes "True" or "False", which bool.Parse reads back.
			xw.WriteStartElement("GroupTwoMultiplicative"); xw.WriteString(this.GroupTwoMultiplicative.ToString()); xw.WriteEndElement();
			// Closes the root; no CultureInfo attribute is written, so this output reloads with
			// the invariant culture.
			xw.WriteEndElement();

			xw.Flush(); xw.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Load settings from XML
		/// </summary>
		/// <param name="serialization"></param>
		public void LoadSerialization(string serialization)
		{
			// Malformed XML throws an XmlException here; otherwise the root element goes to the
			// node overload.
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
			// The invariant culture is the default; a CultureInfo attribute on the root switches
			// parsing of the rates and surtax values to that culture, e.g. "fr-FR" reads "0,07" as
			// 0.07.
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

			// The first eight elements, ID through CityRate, are required: a missing one leaves
			// xmlnode null and InnerText throws, with earlier fields already changed.
			xmlnode = node.SelectSingleNode("ID"); ID = int.Parse(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("Name"); Name = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("State"); this.State = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("City"); City = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("County"); County = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("CountyRate"); CountyRate = double.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("StateRate"); StateRate = double.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("CityRate"); CityRate = double.Parse(xmlnode.InnerText, ifp);

			// Allows Clients to be serialized lacking the existance of these items.
			xmlnode = node.SelectSingleNode("OtherRate"); if(xmlnode != null) OtherRate = double.Parse(xmlnode.InnerText, ifp);
			// From OtherRate on, each element is optional; when one is absent its property keeps
			// its current value, which on a new object is zero, null or the enum's zero value.
			xmlnode = node.SelectSingleNode("SurTaxRate"); if(xmlnode != null) SurTaxRate = decimal.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("SurTaxLimit"); if(xmlnode != null) SurTaxLimit = decimal.Parse(xmlnode.InnerText, ifp);
			xmlnode = node.SelectSingleNode("TaxExemptType"); if(xmlnode != null) TaxExemptType = xmlnode.InnerText;
			// Convert.ToInt32 followed by a cast accepts any integer, including values such as 0
			// or 7 that name no group member.
			xmlnode = node.SelectSingleNode("StateGroup"); if(xmlnode != null) StateGroup = (ClientTaxCodeGroups)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("CityGroup"); if(xmlnode != null) CityGroup = (ClientTaxCodeGroups)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("CountyGroup"); if(xmlnode != null) CountyGroup = (ClientTaxCodeGroups)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("OtherGroup"); if(xmlnode != null) OtherGroup = (ClientTaxCodeGroups)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("ShippingTaxableDefault"); if(xmlnode != null) ShippingTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("HandlingTaxableDefault"); if(xmlnode != null) HandlingTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("MiscTaxableDefault"); if(xmlnode != null) MiscTaxableDefault = (TaxCalculationTypes)Convert.ToInt32(xmlnode.InnerText);
			xmlnode = node.SelectSingleNode("VendorID"); if(xmlnode != null) VendorID = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("GroupOneName"); if(xmlnode != null) GroupOneName = xmlnode.InnerText;
			xmlnode = node.SelectSingleNode("GroupTwoName"); if(xmlnode != null) GroupTwoName = xmlnode.InnerText;
			// bool.Parse ignores case, so both "true" and "True" load.
			xmlnode = node.SelectSingleNode("GroupTwoMultiplicative"); if(xmlnode != null) GroupTwoMultiplicative = bool.Parse(xmlnode.InnerText); 
		}

		/// <summary>
		/// Call this method to return the total tax for a given tax group ( group 1, group 2, group 3).
		/// </summary>
		/// <param name="eGroup">The tax group that you want to get the tax for.</param>
		/// <returns>The total tax for a given tax group ( group 1, group 2, group 3).</returns>
		public double GetTotalTaxForGroup(ClientTaxCodeGroups eGroup)
		{
			// Each of the four rates is added when its own group equals eGroup, so a rate counts
			// toward at most one group. E.g. city 0.01 and state 0.05 in GroupOne, county 0.02 in
			// GroupTwo, other 0.03 in GroupThree: GroupOne gives 0.06, GroupTwo 0.02, GroupThree
			// 0.03. A group with no rates assigned returns 0.
			double dTax = 0;

			if (this.CityGroup == eGroup)
				dTax += this.CityRate;

			if (this.CountyGroup == eGroup)
				dTax += this.CountyRate;

			if (this.StateGroup == eGroup)
				dTax += this.StateRate;

			if (this.OtherGroup == eGroup)
				dTax += this.OtherRate;
			
			return dTax;
		}
		#endregion

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version comes first, then fields in a fixed order that LoadBinarySerialization
			// reads back one for one; adding, removing or reordering a write needs the same change
			// there and a new version number.
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.Write(this.City);
			// Group and taxable-default enums are written as optimized integers and cast back to
			// their enum on load.
			writer.WriteOptimized(Convert.ToInt32(this.CityGroup));
			writer.Write(this.CityRate);
			writer.Write(this.County);
			writer.WriteOptimized(Convert.ToInt32(this.CountyGroup));
			writer.Write(this.CountyRate);
			writer.Write(this.GroupOneName);
			writer.Write(this.GroupTwoMultiplicative);
			writer.Write(this.GroupTwoName);
			writer.WriteOptimized(Convert.ToInt32(this.HandlingTaxableDefault));
			writer.WriteOptimized(this.ID);
			writer.WriteOptimized(Convert.ToInt32(this.MiscTaxableDefault));
			writer.Write(this.Name);
			writer.WriteOptimized(Convert.ToInt32(this.OtherGroup));
			writer.Write(this.OtherRate);
			// Both surtax values use the decimal overload and are read back with ReadDecimal.
			writer.Write(this.SurTaxRate);
			writer.Write(this.SurTaxLimit);
			writer.WriteOptimized(Convert.ToInt32(this.ShippingTaxableDefault));
			writer.Write(this.State);
			writer.WriteOptimized(Convert.ToInt32(this.StateGroup));
			writer.Write(this.StateRate);
			writer.Write(this.TaxExemptType);
			writer.Write(this.VendorID);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
{
			// The version check comes before any field, so a stream of another version throws
			// without changing this object.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}
// Each read matches the write at the same position in GetBinarySerialization; the typed reads
// (string, optimized int, double, boolean, decimal) must agree with the writer overload used
// there, or every later field is read from the wrong bytes.
this.City = reader.ReadString();
			this.CityGroup = (ClientTaxCodeGroups)reader.ReadOptimizedInt32();
			this.CityRate = reader.ReadDouble();
			this.County = reader.ReadString();
			this.CountyGroup = (ClientTaxCodeGroups)reader.ReadOptimizedInt32();
			this.CountyRate = reader.ReadDouble();
			this.GroupOneName = reader.ReadString();
			this.GroupTwoMultiplicative = reader.ReadBoolean();
			this.GroupTwoName = reader.ReadString();
			this.HandlingTaxableDefault = (TaxCalculationTypes)reader.ReadOptimizedInt32();
			this.ID = reader.ReadOptimizedInt32();
			this.MiscTaxableDefault = (TaxCalculationTypes)reader.ReadOptimizedInt32();
			this.Name = reader.ReadString();
			this.OtherGroup = (ClientTaxCodeGroups)reader.ReadOptimizedInt32();
			this.OtherRate = reader.ReadDouble();
			this.SurTaxRate = reader.ReadDecimal();
			this.SurTaxLimit = reader.ReadDecimal();
			this.ShippingTaxableDefault = (TaxCalculationTypes)reader.ReadOptimizedInt32();
			this.State = reader.ReadString();
			this.StateGroup = (ClientTaxCodeGroups)reader.ReadOptimizedInt32();
			this.StateRate = reader.ReadDouble();
			this.TaxExemptType = reader.ReadString();
			this.VendorID = reader.ReadString();
			// Closed only on a top-level load; a parent that passed CalledFromParent true keeps
			// reading from the same reader.
			if (CalledFromParent == false) { reader.Close(); }
}
	}

	/// <summary>
	/// Typed list of tax codes; its binary form comes from the generic base class, set up through
	/// the two overrides below, while XML is handled here.
	/// </summary>
	public class ClientTaxCodeList : WELLERIABinarySerializationList<ClientTaxCode>
	{
		private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// The version number this list type reports through the override for its binary stream.
		/// </summary>
		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}

		/// <summary>
		/// Tells the base class which child type the list holds.
		/// </summary>
		protected override Type ChildObjectType
		{
			get { return typeof(ClientTaxCode); }
		}

		/// <summary>
		/// Serilize the client list to XML
		/// </summary>
		/// <returns>XML string</returns>
		public string GetSerialization()
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            
			// The root wraps each code's XML in list order.
			xw.WriteStartElement("ClientTaxCodeList");

            foreach (ClientTaxCode ctc in this)
            {
                // WriteRaw inserts each code's XML unescaped, so its ClientTaxCode element becomes
                // a real child element of the list root rather than escaped text.
                xw.WriteRaw(ctc.GetSerialization());
            }

			xw.WriteEndElement();
			xw.Flush(); xw.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Items are appended to whatever the list already holds; loading into a non-empty list
		/// keeps the old entries, so loading the same XML twice holds each code twice.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument xmlDoc = new XmlDocument ();
			xmlDoc.LoadXml(sXML);

            // Every child node of the root, whatever its name, becomes one ClientTaxCode, so the
            // root must hold only ClientTaxCode elements like those GetSerialization writes.
            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                ClientTaxCode ctc = new ClientTaxCode();
                // A child missing a required element throws here, and the codes added before it
                // stay in the list.
                ctc.LoadSerialization(node);
                this.Add(ctc);
            }
		}
	}
}
