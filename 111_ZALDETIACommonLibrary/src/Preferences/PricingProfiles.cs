/*
 * Stores a list of pricing profiles and reads or writes them as a PricingProfiles XML element.
 * Binary handling is left to the base list, using this class's version and element type.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Preferences
{
	/// <summary>
	/// A PricingProfile list.
	/// </summary>
	public class PricingProfiles : WELLERIABinarySerializationList<PricingProfile>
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
			get { return typeof(PricingProfile); }
		}
		#endregion

		public PricingProfiles() { }

		public PricingProfiles(int capacity) : base(capacity) { }

		public PricingProfiles(IEnumerable<PricingProfile> list) : base(list) { }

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
			myXmlTextWriter.WriteStartElement("PricingProfiles");

			foreach (PricingProfile profile in this)
			{
				// Both flags are false, so each profile is written in its full form, including
				// associations and any general preferences.
				profile.GetSerialization(myXmlTextWriter, false, false);
			}
			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			foreach (XmlNode currentNode in rootNode.ChildNodes)
			{
				if (currentNode.NodeType == XmlNodeType.Element)
				{
					// Only PricingProfile elements become profiles; other children are ignored,
					// and new profiles are appended to any already in the list.
					if (currentNode.Name == "PricingProfile")
					{
						var pricingProfile = new PricingProfile();
						pricingProfile.LoadSerialization(currentNode);
						this.Add(pricingProfile);
					}
				}
			}
		}

		public void LoadSerialization(string sXML)
		{
			var xmlDoc = new XmlDocument();
			// LoadXml throws on malformed input, and the root element is treated as the
			// PricingProfiles wrapper.
			xmlDoc.LoadXml(sXML);
			this.LoadSerialization(xmlDoc.DocumentElement);
		}

		#endregion
	}
}
