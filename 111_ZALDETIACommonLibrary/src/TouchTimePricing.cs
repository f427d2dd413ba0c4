/*
 * Holds one touch-time pricing row: rate type, crew size, float rate, interval, and two
 * minimum-charge integers. It converts the row to a versioned binary form and to an XML fragment.
 * The binary pair writes and reads the six values in one fixed order after the version number. The
 * XML pair writes one element per value and reads each back by name, treating every element as
 * optional. The list class nests the fragment under its own root and passes each child node to
 * LoadSerialization(XmlNode).
 */
using System;
using System.Data.SqlClient;
using System.Security.Cryptography.X509Certificates;
using System.Xml;



namespace ZALDETIA.CommonLibrary
	{
public class TouchTimePricing : WELLERIABinarySerialization
	{
	#region Properties

	/// <summary>
	/// The order here must match LoadBinarySerialization exactly. The float rate goes out through
	/// Write rather than WriteOptimized, and the load side reads it back with ReadSingle.
	/// </summary>
	protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
		writer.WriteOptimized(m_iBinarySerializeVersion);

		writer.WriteOptimized(Convert.ToInt32(m_eRateType));
		writer.WriteOptimized(m_iCrewSize);
		writer.Write(m_fRate);
		writer.WriteOptimized(m_iInterval);

		writer.WriteOptimized(m_iMinChargeFactor);
		writer.WriteOptimized(m_iMinChargeCutoff);


		return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
		}
	//end function


	protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
		{
		// A version other than 1 throws before any field is assigned.
		short iBinarySerializeVersion = reader.ReadOptimizedInt16();
		if (iBinarySerializeVersion != m_iBinarySerializeVersion)
			throw new Exception(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());

		m_eRateType = (TouchTimeRateType)reader.ReadOptimizedInt32();
		m_iCrewSize = reader.ReadOptimizedInt32();
		m_fRate = reader.ReadSingle();
		m_iInterval = reader.ReadOptimizedInt32();

		m_iMinChargeFactor = reader.ReadOptimizedInt32();
		m_iMinChargeCutoff = reader.ReadOptimizedInt32();

		// The reader stays open for the caller when CalledFromParent is true.
		if (!CalledFromParent)
			reader.Close();
		}



	/// <summary>
	/// The load side compares each stream's leading version to this value, so it must change with
	/// any change to the binary field list.
	/// </summary>
	private const short m_iBinarySerializeVersion = 1;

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
	private float m_fRate = new float();
	public float Rate
		{
		get { return m_fRate; }
		set { m_fRate = value; }
		}
	private int m_iInterval = new int();
	public int Interval
		{
		get { return m_iInterval; }
		set { m_iInterval = value; }
		}
	private int m_iMinChargeFactor = new int();
	public int MinChargeFactor
		{
		get { return m_iMinChargeFactor; }
		set { m_iMinChargeFactor = value; }
		}
	private int m_iMinChargeCutoff = new int();
	public int MinChargeCutoff
		{
		get { return m_iMinChargeCutoff; }
		set { m_iMinChargeCutoff = value; }
		}

	/// <summary>
	/// Produces an indented fragment with no XML declaration. Rate is formatted with invariant
	/// culture, so 1.5 is written as "1.5"; the integers use their default ToString.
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
		xml.WriteStartElement("TouchTimePricing");

		// ========== RATETYPE ==========
		xml.WriteStartElement("RateType"); xml.WriteString(Convert.ToInt32(m_eRateType).ToString()); xml.WriteEndElement();

		// ========== CREWSIZE ==========
		xml.WriteStartElement("CrewSize"); xml.WriteString(m_iCrewSize.ToString()); xml.WriteEndElement();

		// ========== RATE ==========
		xml.WriteStartElement("Rate"); xml.WriteString(m_fRate.ToString(cultureInfo)); xml.WriteEndElement();

		// ========== INTERVAL ==========
		xml.WriteStartElement("Interval"); xml.WriteString(m_iInterval.ToString()); xml.WriteEndElement();

		// ========== MINCHARGEFACTOR ==========
		xml.WriteStartElement("MinChargeFactor"); xml.WriteString(m_iMinChargeFactor.ToString()); xml.WriteEndElement();

		// ========== MINCHARGECUTOFF ==========
		xml.WriteStartElement("MinChargeCutoff"); xml.WriteString(m_iMinChargeCutoff.ToString()); xml.WriteEndElement();

		// End our XML section.
		xml.WriteEndElement();

		xml.Flush();
		xml.Close();

		return sb.ToString();
		}

	public void LoadSerialization(string serialization)
		{
		// Parse the XML information.
		var xml = new XmlDocument();
		xml.LoadXml(serialization);

		LoadSerialization(xml.DocumentElement);
		}

	/// <summary>
	/// Fields are matched by element name and the root name is not checked. A missing element keeps
	/// the field's current value.
	/// </summary>
	public void LoadSerialization(XmlNode Root)
		{
		// Grab the culture info for floating points.
		IFormatProvider cultureInfo = System.Globalization.CultureInfo.InvariantCulture;

		// Grab all our values.
		// ========== RATETYPE ==========
		XmlNode nodeTemp = Root.SelectSingleNode("RateType");
		if (nodeTemp != null)
			{
			int iTemp;
			// The cast accepts any parsed integer, even one with no named TouchTimeRateType
			// member.
			if (Int32.TryParse(nodeTemp.InnerText, out iTemp))
				m_eRateType = (TouchTimeRateType) iTemp;
			}

		// ========== CREWSIZE ==========
		nodeTemp = Root.SelectSingleNode("CrewSize");
		// The integer fields pass to TryParse as out fields, so present but unparsable text such
		// as "x" sets the field to 0.
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iCrewSize);

		// ========== RATE ==========
		nodeTemp = Root.SelectSingleNode("Rate");
		// Unlike the integer fields, Rate goes through Convert.ToSingle, which throws
		// FormatException on unparsable text instead of falling back to 0.
		if (nodeTemp != null)
			m_fRate = Convert.ToSingle(nodeTemp.InnerText, cultureInfo);

		// ========== INTERVAL ==========
		nodeTemp = Root.SelectSingleNode("Interval");
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iInterval);

		// ========== MINCHARGEFACTOR ==========
		nodeTemp = Root.SelectSingleNode("MinChargeFactor");
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iMinChargeFactor);

		// ========== MINCHARGECUTOFF ==========
		nodeTemp = Root.SelectSingleNode("MinChargeCutoff");
		if (nodeTemp != null)
			Int32.TryParse(nodeTemp.InnerText, out m_iMinChargeCutoff);
		}

	#endregion
	}
}
