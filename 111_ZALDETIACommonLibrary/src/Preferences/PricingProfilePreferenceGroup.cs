/*
 * Groups the preference sections that apply to one brand, identified by BrandID, and serializes
 * them to XML and to the versioned binary format. BrandID doubles as the object's Key and is
 * passed down when customer price items are generated, so the sections produce items for that
 * brand. A section is looked up by its DiscountCodeID, and Clone copies the sections through their
 * own Clone.
 */
using System;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.Preferences
{
	/// <summary>
	/// A collection of collateral preferences specific to a particular brand.
	/// </summary>
	public class PricingProfilePreferenceGroup : WELLERIABinarySerializationWithKey
	{
		#region Binary serialization

		/// <summary>
		/// Defines the binary serialization version of this object.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		#endregion


		/// <summary>
		/// Sections start as an empty collection so both loaders can fill it without a null check.
		/// </summary>
		public PricingProfilePreferenceGroup()
		{
			this.ProfilePreferenceSections = new PricingProfilePreferenceSections();
		}

		public PricingProfilePreferenceGroup Clone()
		{
			var copy = new PricingProfilePreferenceGroup()
			{
				BrandID = this.BrandID,
				ProfilePreferenceSections = this.ProfilePreferenceSections.Clone(),
			};
			return copy;
		}

		public int BrandID { get; set; }

		public PricingProfilePreferenceSections ProfilePreferenceSections { get; set; }

		/// <summary>
		/// Linear scan that returns the first section whose DiscountCodeID matches, or null when
		/// the list is null or nothing matches.
		/// </summary>
		public PricingProfilePreferenceSection GetPricingProfilePreferenceSection(Guid sectionDiscountCodeID)
		{
			if (this.ProfilePreferenceSections == null) return null;
			foreach (var section in this.ProfilePreferenceSections)
			{
				if (section.DiscountCodeID == sectionDiscountCodeID)
				{
					return section;
				} 
			}
			return null;
		}

		#region xml serialization

		public string GetSerialization()
		{
			var sb = new StringBuilder();
			using (var myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
			{
				this.GetSerialization(myXmlTextWriter);
				myXmlTextWriter.Flush();
			}

			return sb.ToString();
		}

		public void GetSerialization(XmlWriter myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("PricingProfilePreferenceGroup");

			myXmlTextWriter.WriteStartElement("BrandID");
			myXmlTextWriter.WriteString(this.BrandID.ToString());
			myXmlTextWriter.WriteEndElement();

			this.ProfilePreferenceSections.GetSerialization(myXmlTextWriter);

			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			foreach (XmlNode currentNode in rootNode.ChildNodes)
			{
				if (currentNode.NodeType == XmlNodeType.Element)
				{
					switch (currentNode.Name)
					{
						case "BrandID":
							// int.Parse throws on an empty or non-numeric BrandID.
							this.BrandID = int.Parse(currentNode.InnerText);
							break;
						case "PricingProfilePreferenceSections":
							// Sections are added to the existing collection, so loading twice
							// appends a second set.
							this.ProfilePreferenceSections.LoadSerialization(currentNode);
							break;
					}
				}
			}
		}

		public void LoadSerialization(string sXML)
		{
			var xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(sXML);
			this.LoadSerialization(xmlDoc.DocumentElement);
		}

		#endregion

		/// <summary>
		/// The key reported to the keyed base class is the brand, which matches how
		/// PricingProfilePreferenceGroups indexes its groups.
		/// </summary>
		public override object Key
		{
			get { return this.BrandID; }
		}

		#region Binary serialization

		/// <summary>
		/// The field order (version, BrandID, sections) must match LoadBinarySerialization exactly.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// be sure to update the m_iBinarySerializationVersion if anything in here is Changed
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.WriteOptimized(this.BrandID);
			this.ProfilePreferenceSections.GetBinarySerialization(writer);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// A stream written with another version number is rejected rather than misread.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			this.BrandID = reader.ReadOptimizedInt32();
			this.ProfilePreferenceSections.LoadBinarySerialization(reader);
			// Only the outermost caller closes the reader, because nested objects keep reading
			// from the same stream.
			if (!CalledFromParent)
				reader.Close();
		}

		#endregion

		#region Customer Price Item Generation

		internal CustomerPriceItemList GenerateCustomerPriceItems(MarkupTypes markupType,DateTime startDate,DateTime endDate)
		{
			return this.ProfilePreferenceSections.GenerateCustomerPriceItems(markupType, startDate, endDate,this.BrandID);
		}


		#endregion
	}
}
