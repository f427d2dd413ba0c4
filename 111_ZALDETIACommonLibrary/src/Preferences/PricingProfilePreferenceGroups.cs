/*
 * Keeps one PricingProfilePreferenceGroup per brand ID together with a set of brand-independent
 * QuotingPreferences, and handles their XML and binary forms. XML output writes every group and
 * adds the general preferences only for a full serialization, meaning neither for a quote nor for
 * a contact, and only when they have data. XML input rebuilds groups from
 * PricingProfilePreferenceGroup elements and fills GeneralPreferences from a QuotingPreferences
 * element. GenerateCustomerPriceItems fans out to each group and collects the results into a
 * dictionary keyed by brand.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.Preferences
{
	/// <summary>
	/// A dictionary of <see cref="PricingProfilePreferenceGroup"/> objects indexed by their brand IDs.
	/// </summary>
	public class PricingProfilePreferenceGroups : WELLERIABinarySerializationDictionary<int,PricingProfilePreferenceGroup>
	{
		#region Binary serialization

		/// <summary>
		/// Defines the binary serialization version of this object.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		protected override short BinarySerializeVersion
		{
			get { return m_iBinarySerializeVersion; }
		}

		protected override Type ChildObjectType
		{
			get { return typeof(PricingProfilePreferenceGroup); }
		}
		#endregion

		public PricingProfilePreferenceGroups()
		{
			this.GeneralPreferences = new QuotingPreferences();
		}

		/// <summary>
		/// A general set of preferences that do not involve individual brands or discount codes.
		/// </summary>
		public QuotingPreferences GeneralPreferences { get; set; }

		/// <summary>
		/// Each group is cloned and re-keyed by its own BrandID, and GeneralPreferences is replaced
		/// by the result of its own Clone.
		/// </summary>
		public PricingProfilePreferenceGroups Clone()
		{
			var copy = new PricingProfilePreferenceGroups();

			foreach (PricingProfilePreferenceGroup group in this.Values)
			{
				copy.Add(group.BrandID, group.Clone());
			}
			copy.GeneralPreferences = this.GeneralPreferences.Clone();
			return copy;
		}



		#region xml serialization

		public string GetSerialization()
		{
			var sb = new StringBuilder();
			using (var myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
			{
				this.GetSerialization(myXmlTextWriter,false,false);
				myXmlTextWriter.Flush();
			}

			return sb.ToString();
		}

		public void GetSerialization(XmlWriter myXmlTextWriter, bool isForQuote, bool isForContact)
		{
			myXmlTextWriter.WriteStartElement("PricingProfilePreferenceGroups");

			foreach (PricingProfilePreferenceGroup group in this.Values)
			{
				group.GetSerialization(myXmlTextWriter);
			}

			// Quote and contact serializations leave the general preferences out, and a full
			// serialization also skips them when HasData(true) returns false.
			if (!isForQuote && !isForContact && this.GeneralPreferences.HasData(true))
			{
				this.GeneralPreferences.GetSerialization(myXmlTextWriter);
			}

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
						case "PricingProfilePreferenceGroup":
							var group = new PricingProfilePreferenceGroup();
							group.LoadSerialization(currentNode);
							// The group's BrandID, as read from the XML, becomes its dictionary
							// key.
							this.Add(group.BrandID,group);
							break;
						case "QuotingPreferences":
							// Loaded into the instance created by the constructor rather than into
							// a new one.
							this.GeneralPreferences.LoadSerialization(currentNode);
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

		#region Binary serialization

		/// <summary>
		/// The layout is the base dictionary data followed by GeneralPreferences, and
		/// LoadBinarySerialization reads them back in this order.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			//Always pass 'true' to the base class method, so we can continue writing to the writer
			base.GetBinarySerialization(writer, true);
			this.GeneralPreferences.GetBinarySerialization(writer);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			//Always pass 'true' to the base class method, so we can continue reading from the reader
			base.LoadBinarySerialization(reader, true);
			this.GeneralPreferences.LoadBinarySerialization(reader);
			if (!CalledFromParent)
				reader.Close();
		}

		#endregion


		/// <summary>
		/// For groups with BrandIDs 3 and 7, the result has keys 3 and 7, each holding the list
		/// that group generated with the profile's markup type and dates. Dictionary.Add throws if
		/// two groups report the same BrandID.
		/// </summary>
		internal Dictionary<int,CustomerPriceItemList> GenerateCustomerPriceItems(MarkupTypes markupType,DateTime startDate,DateTime endDate)
		{
			Dictionary<int,CustomerPriceItemList> dctRetVal = new Dictionary<int, CustomerPriceItemList>();
			
			foreach (var preferenceGroup in this.Values)
			{
				dctRetVal.Add(preferenceGroup.BrandID, preferenceGroup.GenerateCustomerPriceItems(markupType, startDate, endDate));
			}

			return dctRetVal;
		}
	}
}
