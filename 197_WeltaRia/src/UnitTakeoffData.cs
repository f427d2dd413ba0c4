using System.Drawing.Imaging;
using System.Globalization;
using System.Runtime.Serialization;
using System.Xml;

using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
	/// <summary>
	/// Represents a single singleton calculation recieved from PKDLL.
	/// </summary>
	[DataContract(Namespace = "http://configurator.example/types")]
	public class UnitTakeoffData
	{
		/// <summary>
		/// Constructor for use during serialization
		/// </summary>
		public UnitTakeoffData()
		{
		}

		/// <summary>
		/// Constructor that initializes all values of the row.
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="NumericValue"></param>
		public UnitTakeoffData(string Name, decimal NumericValue)
		{
			this.Name = Name;
			this.NumericValue = NumericValue;
		}
		/// <summary>
		/// Constructor that initializes all values of the row.
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="NumericValue"></param>
		/// <param name="StringValue"></param>
		public UnitTakeoffData(string Name, decimal NumericValue, string StringValue)
		{
			this.Name = Name;
			this.NumericValue = NumericValue;
			this.StringValue = StringValue;
		}

		/// <summary>
		/// Constructor taking a string value rather than a numeric value
		/// </summary>
		/// <param name="Name"></param>
		/// <param name="StringValue"></param>
		public UnitTakeoffData(string Name, string StringValue)
		{
			this.Name = Name;
			// NumericValue assigns itself here, so it stays at its default of zero.
			this.NumericValue = NumericValue;
			this.StringValue = StringValue;
		}

		[DataMember]
		public string Name { get; set; }
		[DataMember]
		public decimal NumericValue { get; set; }
		[DataMember]
		public string StringValue { get; set; }

		/// <summary>
		/// Copies all three values into a new instance; strings are shared, which is harmless as
		/// they are immutable.
		/// </summary>
		public UnitTakeoffData Clone()
		{
			return new UnitTakeoffData(this.Name, this.NumericValue, this.StringValue);
		}
		/// <summary>
		/// The element order is Name, StringValue, NumericValue, each with its data in a Value
		/// attribute; LoadSerialization reads by element name, so order does not matter there.
		/// </summary>
		public void GetSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("UnitTakeoffData");

			myXmlTextWriter.WriteStartElement("Name");
			myXmlTextWriter.WriteAttributeString("Value", this.Name);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("StringValue");
			myXmlTextWriter.WriteAttributeString("Value", this.StringValue);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("NumericValue");
			// Invariant culture keeps the decimal separator a period, for example 1.5 rather than
			// 1,5, so the value round-trips across cultures.
			myXmlTextWriter.WriteAttributeString("Value", this.NumericValue.ToString(CultureInfo.InvariantCulture));
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteEndElement();
		}
		/// <summary>
		/// Unknown child elements are ignored, and fields with no element keep their current
		/// values.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			if (node != null)
			{
				foreach (XmlNode unitTakeoffDataNode in node.ChildNodes)
				{
					if (unitTakeoffDataNode.NodeType == XmlNodeType.Element)
					{
						switch (unitTakeoffDataNode.Name)
						{
							case "Name":
								// Reads the first attribute by position, so the Value attribute
								// must stay the only or first attribute.
								string strName = XmlUtilities.GetAttrValue(unitTakeoffDataNode, 0);
								this.Name = strName;
								break;
							case "StringValue":
								string strStringValue = XmlUtilities.GetAttrValue(unitTakeoffDataNode, 0);
								this.StringValue = strStringValue;
								break;
							case "NumericValue":
								string strNumericValue = XmlUtilities.GetAttrValue(unitTakeoffDataNode, 0);
								// An empty or non-numeric value throws a FormatException here.
								this.NumericValue = decimal.Parse(strNumericValue, CultureInfo.InvariantCulture);
								break;
							default:
								break;
						}
					}
				}
			}
		}
	}
}
