/*
 * Holds the user and client associations of one pricing profile as a list, and converts them to
 * and from XML and the binary format of its base list. Each association writes itself, so this
 * class only adds the PricingProfileAssociations wrapper element on output and picks out
 * PricingProfileAssociation children on input. Clone builds a new list of per-element copies.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Preferences
{
	/// <summary>
	/// A <see cref="PricingProfileAssociation"/> list.
	/// </summary>
	public class PricingProfileAssociations : WELLERIABinarySerializationList<PricingProfileAssociation>
	{
		public PricingProfileAssociations() { }

		public PricingProfileAssociations(int capacity) : base(capacity) { }

		public PricingProfileAssociations(IEnumerable<PricingProfileAssociation> list) : base(list) { }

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
			get { return typeof(PricingProfileAssociation); }
		}
		#endregion

		#region Methods

		/// <summary>
		/// Each element is cloned, so editing the copy's associations leaves this list untouched;
		/// the capacity is preset to Count.
		/// </summary>
		public PricingProfileAssociations Clone()
		{
			var copy = new PricingProfileAssociations(Count);
			foreach (PricingProfileAssociation sassoc in this)
			{
				copy.Add(sassoc.Clone());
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
			myXmlTextWriter.WriteStartElement("PricingProfileAssociations");

			foreach (PricingProfileAssociation assoc in this)
			{
				assoc.GetSerialization(myXmlTextWriter);
			}
			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Appends to the current contents rather than replacing them, and child elements with any
		/// other name are ignored.
		/// </summary>
		public void LoadSerialization(XmlNode rootNode)
		{
			foreach (XmlNode currentNode in rootNode.ChildNodes)
			{
				if (currentNode.NodeType == XmlNodeType.Element)
				{
					if (currentNode.Name == "PricingProfileAssociation")
					{
						var assoc = new PricingProfileAssociation();
						assoc.LoadSerialization(currentNode);
						this.Add(assoc);
					}
				}
			}
		}

		/// <summary>
		/// The string's root element is passed as rootNode, so it should be the
		/// PricingProfileAssociations wrapper; malformed XML makes LoadXml throw.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			var xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(sXML);
			this.LoadSerialization(xmlDoc.DocumentElement);
		}

		#endregion

		#endregion
	}
}
