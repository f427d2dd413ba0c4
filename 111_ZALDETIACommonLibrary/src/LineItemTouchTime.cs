/*
 * Holds one touch-time entry for a line item: IDs, rate type, crew size, skill level, reason code,
 * quantity, three flags and total time. It converts that entry to and from a versioned binary form
 * and an XML fragment. The binary pair writes and reads the values in one fixed order after a
 * version number. The XML pair writes one child element per value and reads them back by element
 * name, so element order in the XML does not matter. Clone gives an independent copy, and the list
 * class nests GetSerialization output under its own root and feeds each child node back into
 * LoadSerialization(XmlNode).
 */
using System;
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Xml;



namespace ZALDETIA.CommonLibrary
	{
public class LineItemTouchTime : WELLERIABinarySerialization
	{
	#region Properties

	/// <summary>
	/// Writes the version first, then each value in exactly the order LoadBinarySerialization reads
	/// them. Adding, removing or reordering a value here needs the same change on the load side and
	/// a new version number, or stored data will be read into the wrong fields.
	/// </summary>
	protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
		writer.WriteOptimized(m_iBinarySerializeVersion);

		writer.Write(m_gLineItemID);
		writer.WriteOptimized(m_iComponentID);
		writer.WriteOptimized(m_iServiceID);
		writer.WriteOptimized(m_iProblemID);
		// Convert.ToInt32 turns the enum into its underlying number; the load side casts that
		// number back to TouchTimeRateType.
		writer.WriteOptimized(Convert.ToInt32(m_eRateType));
		writer.WriteOptimized(m_iCrewSize);
		writer.WriteOptimized(m_iSkillLevel);
		writer.WriteOptimized(m_iReasonCodeID);
		writer.WriteOptimized(Quantity);
		writer.Write(MultiplyByLineQty);
		writer.Write(NoCharge);
		writer.WriteOptimized(TotalTime);
		writer.Write(Complete);

		return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
		}
	//end function


	protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
		{
		// A stream whose leading version is not 1 makes this throw before any field is assigned,
		// so the object keeps its previous values.
		short iBinarySerializeVersion = reader.ReadOptimizedInt16();
		if (iBinarySerializeVersion != m_iBinarySerializeVersion)
			throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

		m_gLineItemID = reader.ReadGuid();
		m_iComponentID = reader.ReadOptimizedInt32();
		m_iServiceID = reader.ReadOptimizedInt32();
		m_iProblemID = reader.ReadOptimizedInt32();
		m_eRateType = (TouchTimeRateType)reader.ReadOptimizedInt32();
		m_iCrewSize = reader.ReadOptimizedInt32();
		m_iSkillLevel = reader.ReadOptimizedInt32();
		m_iReasonCodeID = reader.ReadOptimizedInt32();
		Quantity = reader.ReadOptimizedInt32();
		MultiplyByLineQty = reader.ReadBoolean();
		NoCharge = reader.ReadBoolean();
		TotalTime = reader.ReadOptimizedInt32();
		Complete = reader.ReadBoolean();

		// When CalledFromParent is true the reader is left open for the caller; only a stand-alone
		// load closes it here.
		if (!CalledFromParent)
			reader.Close();
		}



	/// <summary>
	/// Both binary methods use this number, and the load side rejects any stream carrying a
	/// different one, so it must change whenever the binary field list changes.
	/// </summary>
	private const short m_iBinarySerializeVersion = 1;

	private Guid m_gLineItemID = new Guid();
	public Guid LineItemID
		{
		get { return m_gLineItemID; }
		set { m_gLineItemID = value; }
		}

	private int m_iComponentID = new int();
	public int ComponentID
		{
		get { return m_iComponentID; }
		set { m_iComponentID = value; }
		}

	private int m_iServiceID = new int();
	public int ServiceID
		{
		get { return m_iServiceID; }
		set { m_iServiceID = value; }
		}

	private int m_iProblemID = new int();
	public int ProblemID
		{
		get { return m_iProblemID; }
		set { m_iProblemID = value; }
		}

	private TouchTimeRateType m_eRateType = new TouchTimeRateType();
	public TouchTimeRateType RateType
		{
		get { return m_eRateType; }
		set { m_eRateType = value; }
		}

	private int m_iCrewSize = new int();
	public int CrewSize
		{
		get { return m_iCrewSize; }
		set { m_iCrewSize = value; }
		}

	private int m_iSkillLevel = new int();
	public int SkillLevel
		{
		get { return m_iSkillLevel; }
		set { m_iSkillLevel = value; }
		}

	private int m_iReasonCodeID = new int();
	public int ReasonCodeID
		{
		get { return m_iReasonCodeID; }
		set { m_iReasonCodeID = value; }
		}

	public int Quantity
		{ get; set; }

	public bool MultiplyByLineQty
		{ get; set; }

	public bool NoCharge
		{ get; set; }

	public int TotalTime
		{ get; set; }

	public bool Complete
		{ get; set; }

	/// <summary>
	/// Copies all thirteen values into a new instance. Each is a Guid, int, TouchTimeRateType or
	/// bool value, so the copy shares no state with this object. A property added to the class must
	/// also be copied here, or clones silently drop it.
	/// </summary>
	public LineItemTouchTime Clone()
		{
		LineItemTouchTime ltt = new LineItemTouchTime();
		ltt.LineItemID = this.LineItemID;
		ltt.ComponentID = this.ComponentID;
		ltt.ServiceID = this.ServiceID;
		ltt.ProblemID = this.ProblemID;
		ltt.RateType = this.RateType;
		ltt.CrewSize = this.CrewSize;
		ltt.SkillLevel = this.SkillLevel;
		ltt.ReasonCodeID = this.ReasonCodeID;
		ltt.Quantity = this.Quantity;
		ltt.MultiplyByLineQty = this.MultiplyByLineQty;
		ltt.NoCharge = this.NoCharge;
		ltt.TotalTime = this.TotalTime;
		ltt.Complete = this.Complete;

		return ltt;
		}


	/// <summary>
	/// Builds an indented fragment with no XML declaration, so the list class can paste it inside
	/// its own root element. Booleans come out as "True" or "False" and RateType as its integer;
	/// for example, Quantity 5 with NoCharge true gives &lt;Quantity&gt;5&lt;/Quantity&gt; and
	/// &lt;NoCharge&gt;True&lt;/NoCharge&gt;.
	/// </summary>
	public string GetSerialization()
		{
		var sb = new System.Text.StringBuilder();
		var settings = new XmlWriterSettings();
		settings.Indent = true;
		settings.OmitXmlDeclaration = true;

		var xml = XmlWriter.Create(sb, settings);
		IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

		// Start it off. 
		xml.WriteStartElement("LineitemTouchTime");

		// ========== LINEITEMID ==========
		xml.WriteStartElement("LineItemID"); xml.WriteString(m_gLineItemID.ToString()); xml.WriteEndElement();

		// ========== COMPONENTID ==========
		xml.WriteStartElement("ComponentID"); xml.WriteString(m_iComponentID.ToString()); xml.WriteEndElement();

		// ========== SERVICEID ==========
		xml.WriteStartElement("ServiceID"); xml.WriteString(m_iServiceID.ToString()); xml.WriteEndElement();

		// ========== PROBLEM ==========
		xml.WriteStartElement("ProblemID"); xml.WriteString(m_iProblemID.ToString()); xml.WriteEndElement();

		// ========== RATETYPE ==========
		xml.WriteStartElement("RateType"); xml.WriteString(Convert.ToInt32(m_eRateType).ToString()); xml.WriteEndElement();

		// ========== CREWSIZE ==========
		xml.WriteStartElement("CrewSize"); xml.WriteString(m_iCrewSize.ToString()); xml.WriteEndElement();

		// ========== SKILLLEVEL ==========
		xml.WriteStartElement("SkillLevel"); xml.WriteString(m_iSkillLevel.ToString()); xml.WriteEndElement();

		// ========== REASONCODEEID ==========
		xml.WriteStartElement("ReasonCodeID"); xml.WriteString(m_iReasonCodeID.ToString()); xml.WriteEndElement();

		// ========== QUANTITY ==========
		xml.WriteStartElement("Quantity"); xml.WriteString(this.Quantity.ToString(cultureInfo)); xml.WriteEndElement();

		// ========== MULTIPLYBYLINEQTY ==========
		xml.WriteStartElement("MultiplyByLineQty"); xml.WriteString(this.MultiplyByLineQty.ToString()); xml.WriteEndElement();

		// ========== NOCHARGE ==========
		xml.WriteStartElement("NoCharge"); xml.WriteString(this.NoCharge.ToString()); xml.WriteEndElement();

		// ========== TOTALTIME ==========
		xml.WriteStartElement("TotalTime"); xml.WriteString(this.TotalTime.ToString(cultureInfo)); xml.WriteEndElement();

		// ========== COMPLETE ==========
		xml.WriteStartElement("Complete"); xml.WriteString(this.Complete.ToString()); xml.WriteEndElement();



		// End our XML section.
		xml.WriteEndElement();

		// Flush pushes any buffered output into the StringBuilder; reading sb before this point
		// could return an incomplete fragment.
		xml.Flush();
		xml.Close();

		return sb.ToString();
		}

	/// <summary>
	/// The root element's name is not checked, so whatever the document element is gets read as a
	/// touch-time entry.
	/// </summary>
	public void LoadSerialization(string serialization)
		{
		// Parse the XML information.
		var xml = new XmlDocument();
		xml.LoadXml(serialization);

		LoadSerialization(xml.DocumentElement);
		}

	public void LoadSerialization(XmlNode Root)
		{
		// Grab the culture info for floating points.
		IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

		// Grab all our values.
		// ========== LINEITEMID ==========
		XmlNode nodeTemp = Root.SelectSingleNode("LineItemID");
		// LineItemID, ComponentID, ServiceID and ProblemID are read without a null check, so each
		// element must be present, and LineItemID text that is not a GUID throws. The three
		// integer IDs are passed to TryParse as out fields, so text such as "abc" sets the field
		// to 0 instead of keeping its old value.
		m_gLineItemID = new Guid(nodeTemp.InnerText);

		// ========== COMPONENTID ==========
		nodeTemp = Root.SelectSingleNode("ComponentID"); Int32.TryParse(nodeTemp.InnerText, out m_iComponentID);

		// ========== SERVICEID ==========
		nodeTemp = Root.SelectSingleNode("ServiceID"); Int32.TryParse(nodeTemp.InnerText, out m_iServiceID);

		// ========== PROBLEM ==========
		nodeTemp = Root.SelectSingleNode("ProblemID"); Int32.TryParse(nodeTemp.InnerText, out m_iProblemID);

		// ========== RATETYPE ==========
		nodeTemp = Root.SelectSingleNode("RateType");
		// RateType and every element after it are optional: a missing element leaves the current
		// value in place. The cast accepts any integer, including one with no named
		// TouchTimeRateType member.
		if (nodeTemp != null)
			{
			int iTemp;
			if (Int32.TryParse(nodeTemp.InnerText, out iTemp))
				m_eRateType = (TouchTimeRateType) iTemp;
			}

		// ========== CREWSIZE ==========
		nodeTemp = Root.SelectSingleNode("CrewSize");
		// When the element is present but its text does not parse, the field becomes 0, because
		// TryParse writes straight into it.
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iCrewSize);

		// ========== SKILLLEVEL ==========
		nodeTemp = Root.SelectSingleNode("SkillLevel");
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iSkillLevel);

		// ========== REASONCODEID ==========
		nodeTemp = Root.SelectSingleNode("ReasonCodeID");
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iReasonCodeID);

		// ========== QUANTITY ==========
		int iTemp1;
		nodeTemp = Root.SelectSingleNode("Quantity");
		// NumberStyles.None allows digits only, so "12" gives 12, while "-3" or " 12" fails and
		// Quantity keeps its previous value.
		if (nodeTemp != null && int.TryParse(nodeTemp.InnerText,
			System.Globalization.NumberStyles.None, cultureInfo, out iTemp1))
			this.Quantity = iTemp1;

		// ========== MULTIPLYBYLINEQTY ==========
		bool bTemp;
		nodeTemp = Root.SelectSingleNode("MultiplyByLineQty");
		// bool.TryParse accepts "True" or "false" in any letter case; any other text leaves
		// MultiplyByLineQty, and NoCharge below, at their previous values.
		if (nodeTemp != null)
			if (bool.TryParse(nodeTemp.InnerText, out bTemp)) this.MultiplyByLineQty = bTemp;

		// ========== NOCHARGE ==========
		nodeTemp = Root.SelectSingleNode("NoCharge");
		if (nodeTemp != null)
			if (bool.TryParse(nodeTemp.InnerText, out bTemp)) this.NoCharge = bTemp;

		// ========== TOTALTIME ==========
		nodeTemp = Root.SelectSingleNode("TotalTime");
		// TotalTime follows the same digits-only rule as Quantity, and keeps its old value on a
		// failed parse.
		if (nodeTemp != null && int.TryParse(nodeTemp.InnerText,
			System.Globalization.NumberStyles.None, cultureInfo, out iTemp1))
			this.TotalTime = iTemp1;

		// ========== COMPLETE ==========
		nodeTemp = Root.SelectSingleNode("Complete");
		if (nodeTemp != null)
			{
			bool bTemp2;
			// Complete differs from the other two flags: text that is present but unparsable
			// resets it to false instead of keeping the old value.
			if (bool.TryParse(nodeTemp.InnerText, out bTemp2))
				Complete = bTemp2;
			else
				Complete = false;
			}
		}

	#endregion
	}
}
