using System;
using System.Linq;
using System.Text;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Preferences
{
	/// <summary>
	/// Represents an association between a pricing profile and either a user or a client account
	/// </summary>
	public class PricingProfileAssociation : WELLERIABinarySerialization
	{
		#region Binary serialization

		/// <summary>
		/// Defines the binary serialization version of this object.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		#endregion

		#region Nested types

		/// <summary>
		/// Defaults to User, so an XML element with no AssociationType child loads as a user
		/// association.
		/// </summary>
		private PricingProfile.AssociationTypes _associationType = PricingProfile.AssociationTypes.User;

		public Guid AssociationID { get; set; }

		public PricingProfile.AssociationTypes AssociationType
		{
			get { return _associationType; }
			set { _associationType = value; }
		}
		#endregion


		#region Constructors

		public PricingProfileAssociation()
		{
		}

		#endregion

		#region Methods

		public PricingProfileAssociation Clone()
		{
			// A Guid and an enum are value types, so this member-wise copy is fully independent of
			// the source.
			var copy = new PricingProfileAssociation()
			{
				AssociationID = AssociationID,
				AssociationType = AssociationType,
			};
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
			myXmlTextWriter.WriteStartElement("PricingProfileAssociation");

			myXmlTextWriter.WriteStartElement("AssociationID");
			myXmlTextWriter.WriteString(this.AssociationID.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("AssociationType");
			// The type is written as its integer value, not its name, so reordering the
			// AssociationTypes members would change what stored XML means.
			myXmlTextWriter.WriteString(Convert.ToInt32(this.AssociationType).ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteEndElement();
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			foreach (XmlNode currentNode in rootNode.ChildNodes)
			{
				if (currentNode.NodeType == XmlNodeType.Element)
				{
					// Unknown child elements are ignored, and a missing AssociationID leaves
					// Guid.Empty.
					switch (currentNode.Name)
					{
						case "AssociationType":
							// An empty or non-numeric value throws FormatException; an
							// out-of-range integer is cast without a check.
							this.AssociationType = (PricingProfile.AssociationTypes)int.Parse(currentNode.InnerText);
							break;
						case "AssociationID":
							this.AssociationID = new Guid(currentNode.InnerText);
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
		/// Gets the binary serialization for this object.
		/// </summary>
		/// <param name="writer">The writer.</param>
		/// <param name="CalledFromParent">if set to <c>true</c> [called from parent].</param>
		/// <returns></returns>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// be sure to update the m_iBinarySerializationVersion if anything in here is Changed
			writer.WriteOptimized(m_iBinarySerializeVersion);

			// Field order here must match LoadBinarySerialization exactly, because the binary form
			// carries no field names.
			writer.Write(AssociationID);
			writer.WriteOptimized(Convert.ToInt32(AssociationType));

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Loads the binary serialization for this object.
		/// </summary>
		/// <param name="reader">The reader.</param>
		/// <param name="CalledFromParent">if set to <c>true</c> [called from parent].</param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// Any stored version other than 1 is rejected, so raising the version makes all older
			// binary data unreadable.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.AssociationID = reader.ReadGuid();
			this.AssociationType = (PricingProfile.AssociationTypes)reader.ReadOptimizedInt32();

			// A parent still reading further fields owns the reader, so only a top-level load
			// closes it.
			if (!CalledFromParent)
				reader.Close();
		}

		#endregion

		#endregion
	}
}
