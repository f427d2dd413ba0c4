/*
 * Carries quotation data between layers: the workflow tasks and links to copy into a quote, the
 * lists of choices for filling in a quote header, and the client information handed to a
 * configurator. Each class writes a versioned binary form. It writes the version number first,
 * then its fields and child lists in a fixed order, and reads them back in that same order, so a
 * change on one side must be mirrored on the other. The two larger classes also build XML text by
 * wrapping each child list's own XML in a named element. Most nested lists must exist before
 * either serialize method runs, either from the constructor, from
 * CreateEmptyLists/CreateEmptyData, or from a binary load.
 */
using WeltaRia.WebCommon;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
	/// <summary>
	/// Carries a quote's workflow task and link lists so they can be serialized and later written
	/// onto a quotation.
	/// </summary>
	public class RemotedQuoteSave : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;
		
		/// <summary>
		/// Both lists start empty and non-null, which the binary methods rely on, since they call
		/// into the lists without null checks.
		/// </summary>
		public RemotedQuoteSave()
		{
			QuoteWFTasks = new QuoteTaskList();
			QuoteWFLinks = new QuoteWFLinkList();
		}

		/// <summary>
		/// Replaces the quote's workflow tasks and links only when both carried lists are non-null
		/// and non-empty; if either is empty the quote is left untouched, e.g. three tasks with
		/// zero links copy nothing.
		/// </summary>
		public void UpdateQuote(Quotation.clsQuotation quote)
		{
			if (QuoteWFTasks != null && QuoteWFTasks.Count > 0 && QuoteWFLinks != null && QuoteWFLinks.Count > 0)
			{
				quote.QuoteWFInfo.Tasks.Clear();
				quote.QuoteWFInfo.Tasks.AddRange(QuoteWFTasks);
				quote.QuoteWFInfo.TaskLinks.Clear();
				quote.QuoteWFInfo.TaskLinks.AddRange(QuoteWFLinks);
				// Called only after both lists have been replaced, so it sees the new tasks and
				// links together.
				quote.QuoteWFInfo.UpdateLinks();
			}
		}

		public QuoteTaskList QuoteWFTasks { get; set; }
		public QuoteWFLinkList QuoteWFLinks { get; set; }

		/// <summary>
		/// Writes version 1, then tasks, then links; LoadBinarySerialization reads them in exactly
		/// that order.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			QuoteWFTasks.GetBinarySerialization(writer);
			QuoteWFLinks.GetBinarySerialization(writer);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short bSerializerVersion = reader.ReadOptimizedInt16();
			// A stream written with any version other than 1 raises an exception before any field
			// is read.
			if (bSerializerVersion != m_iBinarySerializeVersion) { throw new Exception(SerializationReader.GetVersionMismatchMessage()); }
			QuoteWFTasks.LoadBinarySerialization(reader);
			// Links are loaded with the just-read task list passed in, so tasks must precede links
			// in the stream.
			QuoteWFLinks.LoadBinarySerialization(reader, QuoteWFTasks);
			
			// The reader is closed only for a top-level call; inside a parent's load it stays open
			// so the parent can keep reading its remaining fields.
			if (!CalledFromParent)
			{ reader.Close(); }
		}
	}



	/// <summary>
	/// Lookup data for a quote header: five client default values plus nine lists of selectable
	/// options.
	/// </summary>
	public class BaseQuoteHeaderAvailableData : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// Only Promotions is created here; the other lists stay null until CreateEmptyLists or a
		/// binary load, and both serialize methods dereference them.
		/// </summary>
		public BaseQuoteHeaderAvailableData()
		{
			ClientInstallation = 0;
			ClientRetentionBillDateTimespan = 0;
			ClientHeldItemDeliveryMethod = HeldItemDeliveryMethods.None;
			ClientDefaultSalesRepID = Guid.Empty;
			ClientShippingAddressDefaultShippingMethodID = Guid.Empty;
			Promotions = new PromotionList();
		}

		public int ClientInstallation { get; set; }
		public int ClientRetentionBillDateTimespan { get; set; }
		public HeldItemDeliveryMethods ClientHeldItemDeliveryMethod { get; set; }
		public Guid ClientDefaultSalesRepID { get; set; }
		public Guid ClientShippingAddressDefaultShippingMethodID { get; set; }
	  public BusinessSegmentList BusinessSegments {   get; set; } 
		public OrderTypeList OrderTypes { get; set; }
		public Scheduling.ShippingMethodList ShippingMethods { get; set; }
		public ShippingBranchList ShippingBranches { get; set; }
		public SalesRepList SalesReps { get; set; }
		public Scheduling.ShippingZoneList ShippingZones { get; set; }
		public PayTermsList PayTerms { get; set; }
		public QuoteHeaderExpandableFieldList QuoteHeaderExpandableFields { get; set; }
		public PromotionList Promotions { get; set; }

		/// <summary>
		/// Gives every list a fresh empty instance and discards any existing contents, including
		/// those of Promotions.
		/// </summary>
		public void CreateEmptyLists()
		{
			BusinessSegments = new BusinessSegmentList();
			OrderTypes = new OrderTypeList();
			ShippingMethods = new Scheduling.ShippingMethodList();
			ShippingBranches = new ShippingBranchList();
			SalesReps = new SalesRepList();
			ShippingZones = new Scheduling.ShippingZoneList();
			PayTerms = new PayTermsList();
			QuoteHeaderExpandableFields = new QuoteHeaderExpandableFieldList();
			Promotions = new PromotionList();
		}

		/// <summary>
		/// Builds an XML string with one child element per property, written in alphabetical order
		/// of element name rather than property order. Scalars are written via ToString, so the
		/// enum appears as its name and the Guids in their default format. Each list's own XML is
		/// inserted raw, unescaped, inside its wrapper element.
		/// </summary>
		public string GetSerialization()
		{
			var result = new StringBuilder();
			var xmlWriter = XmlWriter.Create(result, XmlSettingHelper.GetSettings());
			xmlWriter.WriteStartElement("BaseQuoteHeaderAvailableData");

			xmlWriter.WriteStartElement("BusinessSegmentList"); xmlWriter.WriteRaw(BusinessSegments.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ClientDefaultSalesRepID"); xmlWriter.WriteString(ClientDefaultSalesRepID.ToString()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ClientHeldItemDeliveryMethod"); xmlWriter.WriteString(ClientHeldItemDeliveryMethod.ToString()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ClientInstallation"); xmlWriter.WriteString(ClientInstallation.ToString()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ClientRetentionBillDateTimespan"); xmlWriter.WriteString(ClientRetentionBillDateTimespan.ToString()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ClientShippingAddressDefaultShippingMethodID"); xmlWriter.WriteString(ClientShippingAddressDefaultShippingMethodID.ToString()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("OrderTypeList"); xmlWriter.WriteRaw(OrderTypes.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("PayTermsList"); xmlWriter.WriteRaw(PayTerms.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("PromotionList"); xmlWriter.WriteRaw(Promotions.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("QuoteHeaderExpandableFieldList"); xmlWriter.WriteRaw(QuoteHeaderExpandableFields.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("SalesRepList"); xmlWriter.WriteRaw(SalesReps.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ShippingBranchList"); xmlWriter.WriteRaw(ShippingBranches.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ShippingMethodList"); xmlWriter.WriteRaw(ShippingMethods.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("ShippingZoneList"); xmlWriter.WriteRaw(ShippingZones.GetSerialization()); xmlWriter.WriteEndElement();

			xmlWriter.WriteEndElement();
			xmlWriter.Flush();
			xmlWriter.Close();

			return result.ToString();
		}

		/// <summary>
		/// Order is the version, the five scalars, then the nine lists; the enum is stored as its
		/// integer value.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);			
			writer.Write(ClientInstallation);
			writer.Write(ClientRetentionBillDateTimespan);
			writer.Write((int)ClientHeldItemDeliveryMethod);
			writer.Write(ClientDefaultSalesRepID);
			writer.Write(ClientShippingAddressDefaultShippingMethodID);
			BusinessSegments.GetBinarySerialization(writer);
			OrderTypes.GetBinarySerialization(writer);
			ShippingMethods.GetBinarySerialization(writer);
			ShippingBranches.GetBinarySerialization(writer);
			SalesReps.GetBinarySerialization(writer);
			ShippingZones.GetBinarySerialization(writer);
			PayTerms.GetBinarySerialization(writer);
			QuoteHeaderExpandableFields.GetBinarySerialization(writer);
			Promotions.GetBinarySerialization(writer);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short bSerializerVersion = reader.ReadOptimizedInt16();
			if (bSerializerVersion != m_iBinarySerializeVersion) { throw new Exception(SerializationReader.GetVersionMismatchMessage()); }
			ClientInstallation = reader.ReadInt32();
			ClientRetentionBillDateTimespan = reader.ReadInt32();
			// The integer is cast back to the enum; a value with no named member is still accepted
			// by the cast.
			ClientHeldItemDeliveryMethod = (HeldItemDeliveryMethods)reader.ReadInt32();
			ClientDefaultSalesRepID = reader.ReadGuid();
			ClientShippingAddressDefaultShippingMethodID = reader.ReadGuid();

			// Each list except Promotions is replaced with a new instance before loading, so
			// earlier contents are discarded.
			BusinessSegments = new BusinessSegmentList();
			BusinessSegments.LoadBinarySerialization(reader);
			OrderTypes = new OrderTypeList();
			OrderTypes.LoadBinarySerialization(reader);
			ShippingMethods = new Scheduling.ShippingMethodList();
			ShippingMethods.LoadBinarySerialization(reader);
			ShippingBranches = new ShippingBranchList();
			ShippingBranches.LoadBinarySerialization(reader);
			SalesReps = new SalesRepList();
			SalesReps.LoadBinarySerialization(reader);
			ShippingZones = new Scheduling.ShippingZoneList();
			ShippingZones.LoadBinarySerialization(reader);
			PayTerms = new PayTermsList();
			PayTerms.LoadBinarySerialization(reader);
			QuoteHeaderExpandableFields = new QuoteHeaderExpandableFieldList();
			QuoteHeaderExpandableFields.LoadBinarySerialization(reader);
			// Promotions is loaded into the instance already held, whether created by the
			// constructor, by CreateEmptyLists or assigned from outside.
			Promotions.LoadBinarySerialization(reader);
			if (!CalledFromParent)
			{ reader.Close(); }
		}
	}

	/// <summary>
	/// Bundles client data with the discount, promotion and warranty lists that apply to that
	/// client.
	/// </summary>
	public class ClientInformationPassedToConfigurator : WELLERIABinarySerialization
	{
		private const short m_iBinarySerializeVersion = 1;

		public ClientInfo ClientInfo { get; set; }
		public DiscountInfoList Discounts { get; set; }
		public PromotionList Promotions {get;set;}
		public WarrantyList Warranties { get; set; }

		/// <summary>
		/// No constructor sets these properties, so this method or a binary load must run before
		/// either serialize method.
		/// </summary>
		public void CreateEmptyData()
		{
			ClientInfo = new ClientInfo();
			Discounts = new DiscountInfoList();
			Promotions = new PromotionList();
			Warranties = new WarrantyList();
		}

		/// <summary>
		/// Produces a root element with one wrapper per member, each holding that member's own XML
		/// inserted unescaped.
		/// </summary>
		public string GetSerialization()
		{
			var result = new StringBuilder();
			var xmlWriter = XmlWriter.Create(result, XmlSettingHelper.GetSettings());
			xmlWriter.WriteStartElement("ClientInformationPassedToConfigurator");

			xmlWriter.WriteStartElement("ClientInfo"); xmlWriter.WriteRaw(ClientInfo.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("Discounts"); xmlWriter.WriteRaw(Discounts.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("Promotions"); xmlWriter.WriteRaw(Promotions.GetSerialization()); xmlWriter.WriteEndElement();
			xmlWriter.WriteStartElement("Warranties"); xmlWriter.WriteRaw(Warranties.GetSerialization()); xmlWriter.WriteEndElement();
			
			xmlWriter.WriteEndElement();
			xmlWriter.Flush();
			xmlWriter.Close();

			return result.ToString();
		}

		/// <summary>
		/// Writes version 1, then the four members in the same order the load reads them.
		/// </summary>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			ClientInfo.GetBinarySerialization(writer);
			Discounts.GetBinarySerialization(writer);
			Promotions.GetBinarySerialization(writer);
			Warranties.GetBinarySerialization(writer);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short bSerializerVersion = reader.ReadOptimizedInt16();
			if (bSerializerVersion != m_iBinarySerializeVersion) { throw new Exception(SerializationReader.GetVersionMismatchMessage()); }		
			// Each member is recreated before loading, so a fresh instance can be loaded without
			// calling CreateEmptyData first.
			ClientInfo = new ClientInfo();
			ClientInfo.LoadBinarySerialization(reader);
			Discounts = new DiscountInfoList();
			Discounts.LoadBinarySerialization(reader);
			Promotions = new PromotionList();
			Promotions.LoadBinarySerialization(reader);
			Warranties = new WarrantyList();
			Warranties.LoadBinarySerialization(reader);
			if (!CalledFromParent)
			{ reader.Close(); }
		}
	}
}
