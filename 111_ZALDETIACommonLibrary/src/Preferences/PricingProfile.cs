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
	/// A pricing profile represents a collection of assets and services with their default frequencies (fixed, ondemand), calculation methods (margin, markup), values and the date ranges of effectivity
	/// applied as default pricing parameters to any newly created quote collateral items that have been associated to the given profile. All pricing callbacks or formulas access the
	/// effective collateral and service values via the profile instance. Because the quote collateral and catalog items are associated to the pricing profile specifically, their respective 
	/// one-time and recurring values (cost, individual rate etc.) can be computed only when the self-managed profile values are accessed (using the profile's effective dates in querying). The
	/// profile initiates a refresh on all of its related catalog and collateral items when changes are detected on any of its profile attributes.
	/// </summary>
	public class PricingProfile : WELLERIABinarySerialization
	{
		#region private variables

		/// <summary>
		/// Cache filled on first call to GetCustomerPriceItems; nothing in this class clears it
		/// when groups, dates or markup type change.
		/// </summary>
		private Dictionary<int, CustomerPriceItemList> m_dctCustomerPriceItems = null;

		#endregion

		#region Binary serialization

		/// <summary>
		/// Defines the binary serialization version of this object.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		#endregion

		#region public variables

		/// <summary>
		/// The association types of a pricing profile
		/// </summary>
		public enum AssociationTypes
		{
			/// <summary>
			/// Represents a User association
			/// </summary>
			User,
			/// <summary>
			/// Represents a Client association
			/// </summary>
			Client
		}

		#endregion

		/// <summary>
		/// Initializes a new instance of the <see cref="PricingProfile"/> class.
		/// </summary>
		public PricingProfile()
		{
			// These defaults are the "not set" values that GetSerialization leaves out, so an
			// omitted element loads back to the same value.
			this.Name = string.Empty;
			this.StartDate = DateTime.MinValue;
			this.EndDate = DateTime.MaxValue;
			this.Overridden = false;
			this.ProfilePreferenceGroups = new PricingProfilePreferenceGroups();
			this.MarkupType = MarkupTypes.Markup;
			this.ProfileAssociations = new PricingProfileAssociations();
		}

		public PricingProfile Clone()
		{
			// ProfileAssociations has a private setter, so it can only be replaced here inside the
			// class; the customer price item cache is not copied.
			var copy = new PricingProfile()
			{
				ProfileID = this.ProfileID,
				Name = this.Name,
				StartDate = this.StartDate,
				EndDate = this.EndDate,
				MarkupType = this.MarkupType,
				Overridden = this.Overridden,
				ProfileAssociations = this.ProfileAssociations.Clone(),
				ProfilePreferenceGroups = this.ProfilePreferenceGroups.Clone(),
			};
			return copy;
		}

		public int ProfileID { get; set; }

		public string Name { get; set; }

		/// <summary>
		/// Date in which the profile becomes effective
		/// </summary>
		public DateTime StartDate { get; set; }

		/// <summary>
		/// Date in which the profile is no longer effective
		/// </summary>
		public DateTime EndDate { get; set; }

		/// <summary>
		/// Indicates whether collateral values should be calculated on a margin or markup method (ie: Markup or Margin).
		/// </summary>
		public MarkupTypes MarkupType { get; set; }

		/// <summary>
		/// A list of user and client associations
		/// </summary>
		public PricingProfileAssociations ProfileAssociations { get; private set; }

		/// <summary>
		/// List of CollateralPricingProfileEntry objects, indicating which collateral items exist in this pricing profile, and the default values for each.
		/// </summary>
		public PricingProfilePreferenceGroups ProfilePreferenceGroups { get; set; }

		/// <summary>
		/// Does this profile include overridden values, even though the profile exists on the server?
		/// </summary>
		public bool Overridden { get; set; }

		/// <summary>
		/// Compares against the local date at midnight, so a StartDate later on today's date counts
		/// as not yet active.
		/// </summary>
		public bool IsActiveToday()
		{
			// Is 'today' is between start and end dates?
			return this.StartDate <= DateTime.Today && this.EndDate >= DateTime.Today;
		}

		public PricingProfilePreferenceGroup GetPricingProfilePreferenceGroup(int brandID)
		{
			PricingProfilePreferenceGroup retVal = null;
			// TryGetValue sets retVal to null when the brand is missing, so both a missing brand
			// and null groups return null.
			this.ProfilePreferenceGroups?.TryGetValue(brandID,out retVal);
			return retVal;
		}

		public PricingProfilePreferenceSection GetPricingProfilePreferenceSection(int brandID,Guid sectionDiscountCodeID)
		{
			return this.GetPricingProfilePreferenceGroup(brandID)?.GetPricingProfilePreferenceSection(sectionDiscountCodeID);
		}

		public PricingProfilePreference GetPricingProfilePreference(int brandID, Guid sectionDiscountCodeID,Guid preferenceDiscountCodeID)
		{
			return this.GetPricingProfilePreferenceGroup(brandID)?.GetPricingProfilePreferenceSection(sectionDiscountCodeID)?.GetPricingProfilePreference(preferenceDiscountCodeID);
		}

		#region xml serialization

		/// <summary>
		/// Gets the serialization.
		/// </summary>
		/// <param name="isForQuote">if set to <c>true</c> [is for quote].</param>
		/// <param name="isForContact">if set to <c>true</c> [is for contact].</param>
		/// <returns></returns>
		public string GetSerialization(bool isForQuote, bool isForContact)
		{
			var sb = new StringBuilder();
			using (var myXmlTextWriter = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
			{
				this.GetSerialization(myXmlTextWriter, isForQuote, isForContact);
				myXmlTextWriter.Flush();
			}

			return sb.ToString();
		}

		/// <summary>
		/// Gets the serialization.
		/// </summary>
		/// <param name="myXmlTextWriter">My XML text writer.</param>
		/// <param name="isForQuote">if set to <c>true</c> [is for quote].</param>
		/// <param name="isForContact">if set to <c>true</c> [is for contact].</param>
		/// <exception cref="System.ArgumentException">The isForQuote and isForContact parameters may not both be true.</exception>
		/// <remarks> If this profile is not overridden, we only need to persist the ProfileID for contacts, 
		/// because this profile is sufficient to derive the rest of the profile's members - and this saves
		/// a lot of bandwidth by not sending the rest of the profile's members.
		/// </remarks>
		public void GetSerialization(XmlWriter myXmlTextWriter, bool isForQuote, bool isForContact)
		{
			// A quote and a contact each drop different parts, so asking for both at once is
			// rejected.
			if (isForContact && isForQuote)
			{
				throw new ArgumentException("The isForQuote and isForContact parameters may not both be true.");
			}

			myXmlTextWriter.WriteStartElement("PricingProfile");

			// A profile that is not overridden is written by ProfileID; an overridden one writes
			// an Overridden flag and no ProfileID.
			if (!this.Overridden)
			{
				myXmlTextWriter.WriteStartElement("ProfileID");
				myXmlTextWriter.WriteValue(this.ProfileID);
				myXmlTextWriter.WriteEndElement();

				// For a contact, only the ProfileID is written and the element is closed early.
				if (isForContact)
				{
					myXmlTextWriter.WriteEndElement();
					return;
				}
			}
			else
			{
				myXmlTextWriter.WriteStartElement("Overridden");
				myXmlTextWriter.WriteValue(this.Overridden);
				myXmlTextWriter.WriteEndElement();
			}


			if (!string.IsNullOrEmpty(this.Name))
			{
				myXmlTextWriter.WriteStartElement("Name");
				myXmlTextWriter.WriteString(this.Name);
				myXmlTextWriter.WriteEndElement();
			}

			// Associations are left out for both quotes and contacts, so a profile loaded from
			// those forms keeps an empty association list.
			if (this.ProfileAssociations != null && !isForQuote && !isForContact)
			{
				this.ProfileAssociations.GetSerialization(myXmlTextWriter);
			}

			if (this.StartDate != DateTime.MinValue)
			{
				myXmlTextWriter.WriteStartElement("StartDate");
				// Invariant culture here must match the invariant parse in LoadSerialization, or
				// dates would round-trip differently across locales.
				myXmlTextWriter.WriteString(this.StartDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
				myXmlTextWriter.WriteEndElement();
			}

			if (this.EndDate != DateTime.MaxValue)
			{
				myXmlTextWriter.WriteStartElement("EndDate");
				myXmlTextWriter.WriteString(this.EndDate.ToString(System.Globalization.CultureInfo.InvariantCulture));
				myXmlTextWriter.WriteEndElement();
			}

			// Markup is the default, so only the other methods are written; this depends on the
			// constructor setting Markup.
			if (this.MarkupType != MarkupTypes.Markup)
			{
				myXmlTextWriter.WriteStartElement("MarkupType");
				myXmlTextWriter.WriteString(Convert.ToInt32(this.MarkupType).ToString());
				myXmlTextWriter.WriteEndElement();
			}

			if (this.ProfilePreferenceGroups != null)
			{
				this.ProfilePreferenceGroups.GetSerialization(myXmlTextWriter, isForQuote, isForContact);
			}

			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Loads the serialization.
		/// </summary>
		/// <param name="rootNode">The current booking node.</param>
		public void LoadSerialization(XmlNode rootNode)
		{
			foreach (XmlNode currentNode in rootNode.ChildNodes)
			{
				if (currentNode.NodeType == XmlNodeType.Element)
				{
					switch (currentNode.Name)
					{
						case "ProfileID":
							// An empty ProfileID element loads as 0 rather than throwing.
							this.ProfileID = int.Parse(string.IsNullOrEmpty(currentNode.InnerText) ? "0" : currentNode.InnerText);
							break;
						case "Name":
							this.Name = currentNode.InnerText;
							break;
						case "StartDate":
							if (!string.IsNullOrEmpty(currentNode.InnerText))
								this.StartDate = DateTime.Parse(currentNode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
							break;
						case "EndDate":
							if (!string.IsNullOrEmpty(currentNode.InnerText))
								this.EndDate = DateTime.Parse(currentNode.InnerText, System.Globalization.CultureInfo.InvariantCulture);
							break;
						case "MarkupType":
							this.MarkupType = (MarkupTypes)int.Parse(currentNode.InnerText);
							break;
						case "PricingProfilePreferenceGroups":
							// Loads into the existing collections, so calling this on a profile
							// that already holds data adds entries to it.
							this.ProfilePreferenceGroups.LoadSerialization(currentNode);
							break;
						case "PricingProfileAssociations":
							this.ProfileAssociations.LoadSerialization(currentNode);
							break;
						case "Overridden":
							// This node is not returned when the profile's Overridden property is false.
							this.Overridden = bool.Parse(currentNode.InnerText);
							break;
					}
				}
			}
		}

		/// <summary>
		/// Loads the serialization.
		/// </summary>
		/// <param name="sXML">The s XML.</param>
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

			// Overridden is not written in binary form, so a binary round trip always leaves it
			// false.
			writer.Write(this.Name);
			writer.WriteOptimized(this.ProfileID);
			writer.Write(this.StartDate);
			writer.Write(this.EndDate);
			writer.WriteOptimized(Convert.ToInt32(this.MarkupType));
			// Groups then associations; LoadBinarySerialization must read them in this same order.
			this.ProfilePreferenceGroups.GetBinarySerialization(writer);
			this.ProfileAssociations.GetBinarySerialization(writer);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Loads the binary serialization for this object.
		/// </summary>
		/// <param name="reader">The reader.</param>
		/// <param name="CalledFromParent">if set to <c>true</c> [called from parent].</param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.Name = reader.ReadString();
			this.ProfileID = reader.ReadOptimizedInt32();
			this.StartDate = reader.ReadDateTime();
			this.EndDate = reader.ReadDateTime();
			this.MarkupType = (MarkupTypes)reader.ReadOptimizedInt32();
			this.ProfilePreferenceGroups.LoadBinarySerialization(reader);
			this.ProfileAssociations.LoadBinarySerialization(reader);

			if (!CalledFromParent)
				reader.Close();
		}

		#endregion

		/// <summary>
		/// Generates the customer price items.
		/// </summary>
		private void GenerateCustomerPriceItems()
		{
			this.m_dctCustomerPriceItems = this.ProfilePreferenceGroups.GenerateCustomerPriceItems(this.MarkupType, this.StartDate, this.EndDate);
		}


		/// <summary>
		/// Retrieves the customer price items.
		/// </summary>
		/// <returns></returns>
		public CustomerPriceItemList GetCustomerPriceItems(int? brandID)
		{
			// An empty result is treated as "not built", so a profile with no groups is rebuilt on
			// every call.
			if (m_dctCustomerPriceItems == null || m_dctCustomerPriceItems.Count == 0) this.GenerateCustomerPriceItems();

			CustomerPriceItemList retVal = new CustomerPriceItemList();
			// A known brand returns the cached list itself, not a copy, so callers that change it
			// also change the cache.
			if (brandID != null)
			{
				if (m_dctCustomerPriceItems.ContainsKey((int)brandID))
				{
					retVal = m_dctCustomerPriceItems[(int)brandID];
				}
			}
			else
			{
				// With no brand given, all brands are merged into a new list in dictionary order.
				foreach (CustomerPriceItemList list in m_dctCustomerPriceItems.Values)
				{
					retVal.AddRange(list);
				}
			}

			return retVal;
		}
	}
}
