/*
 * Holds the preference sections of one brand group and produces that brand's customer price items
 * from them. Generation runs in two passes over a single shared CustomerPriceItemList. First the
 * section whose SectionCodeBackendName is DEFAULT_PROFILE_CODE writes to it, then every other
 * section writes with that default section passed in. XML loading treats each child node as a
 * section, and Clone copies each section with Clone(true).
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
	/// A list of <see cref="PricingProfilePreferenceSection"/> objects
	/// </summary>
	public class PricingProfilePreferenceSections : WELLERIABinarySerializationList<PricingProfilePreferenceSection>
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
			get { return typeof(PricingProfilePreferenceSection); }
		}
		#endregion

		public PricingProfilePreferenceSections() { }

		public PricingProfilePreferenceSections(int capacity) : base(capacity) { }

		public PricingProfilePreferenceSections(IEnumerable<PricingProfilePreferenceSection> list) : base(list) { }

		/// <summary>
		/// Capacity is preset to Count, and each element is copied through Clone(true) rather than
		/// shared.
		/// </summary>
		public PricingProfilePreferenceSections Clone()
		{
			var copy = new PricingProfilePreferenceSections(this.Count);
			foreach (PricingProfilePreferenceSection secPref in this)
			{
				copy.Add(secPref.Clone(true));
			}
			return copy;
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
			myXmlTextWriter.WriteStartElement("PricingProfilePreferenceSections");

			foreach (PricingProfilePreferenceSection section in this)
			{
				section.GetSerialization(myXmlTextWriter);
			}
			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			// Allow for deprecated PricingProfileEntries
			foreach (XmlNode currentNode in rootNode.ChildNodes)
			{
				// There is no node-type or name check here: every child node, whatever its element
				// name, is handed to PricingProfilePreferenceSection.LoadSerialization and added.
				var section = new PricingProfilePreferenceSection();
				section.LoadSerialization(currentNode);
				this.Add(section);
			}
		}

		public void LoadSerialization(string sXML)
		{
			var xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(sXML);
			this.LoadSerialization(xmlDoc.DocumentElement);
		}

		#endregion


		#region Customer Price Item Generation

		internal CustomerPriceItemList GenerateCustomerPriceItems(MarkupTypes markupType, DateTime startDate, DateTime endDate, int brandID)
		{
			var dctRetVal = new CustomerPriceItemList();
			
			//This generation must happen in steps, because the default section overrides any
			//other sections' preferences and their respective values.
			PricingProfilePreferenceSection defaultSection = this.FindDefaultSection();

			//First, generate a set of values from the default preferences.
			if (defaultSection != null)
			{
				// The default section is given null as its default and writes into the list first,
				// ahead of every other section.
				defaultSection.GenerateCustomerPriceItems(markupType, startDate, endDate, brandID, null, dctRetVal);
			}

			//Next, generate and override values based upon any other preferences.
			foreach (var preferenceSection in this)
			{
				// Every section with the default backend name is skipped, so a second section with
				// that name is never processed.
				if (preferenceSection.SectionCodeBackendName != "DEFAULT_PROFILE_CODE")
				{
					// When no default section exists, null is passed here as well.
					preferenceSection.GenerateCustomerPriceItems(markupType, startDate, endDate, brandID, defaultSection, dctRetVal);
				}
			}

			return dctRetVal;
		}
		#endregion

		/// <summary>
		/// Returns the first section named DEFAULT_PROFILE_CODE, or null when there is none.
		/// </summary>
		private PricingProfilePreferenceSection FindDefaultSection()
		{
			foreach (var preferenceSection in this)
			{
				if (preferenceSection.SectionCodeBackendName == "DEFAULT_PROFILE_CODE")
				{
					return preferenceSection;
				}
			}
			return null;
		}




	}
}
