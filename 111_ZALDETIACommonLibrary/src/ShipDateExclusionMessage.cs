/*
 * Models reasons a line item's ship date is excluded, each as a message that can be written to XML
 * or to the binary format and read back from either. The abstract base owns the shared fields (ID,
 * Type, LineItemIDs) and fixes the order: base data first, then the subclass's extended data
 * through abstract hooks, with Type stored as a byte. XML loads and binary loads both go through
 * those hooks, and each subclass reads back exactly what it wrote. Each subclass constructor sets
 * its Type, and several take a display text from the resource Strings, which GetMessage and
 * ToString then return.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;
using CommonLibraryResources;


namespace ZALDETIA.CommonLibrary
{
	public abstract class AShipDateExclusionMessage : WELLERIABinarySerialization
	{
		#region Constructors
		protected AShipDateExclusionMessage()
		{ }
		#endregion

		#region Constants
		// Binary Serializer constants
		public const int BinarySerializationVersion = 1;
		#endregion

		#region Properties
		/// <summary>
		/// The ID of the ShipDateExclusion gets set 
		/// when the result is added to the end of the list of 
		/// ShipDateExclusions for the work center
		/// </summary>
		public long ID { get; set; }
		/// <summary>
		/// Type of message
		/// </summary>
		public ShipDateExclusionTypes Type { get; set; }
		/// <summary>
		/// List of line items that are getting have there ship dates extended.
		/// All line item ids should have same end comm date
		/// </summary>
		public List<Guid> LineItemIDs { get; set; }
		#endregion Properties

		// Message
		public abstract string GetMessage();

		/// <summary>
		/// Get the Serialization of a message - base and extended
		/// </summary>
		/// <returns></returns>
		public string GetSerialization()
		{
			// The XmlWriter writes into this builder, so the builder's text is complete only after
			// the Flush and Close below.
			StringBuilder saOut = new StringBuilder();
			XmlWriter dw = XmlWriter.Create(saOut, XmlSettingHelper.GetSettings());

			// Culture to use when serializing data, all times have to be in the same Culture
			IFormatProvider CultureInfo = System.Globalization.CultureInfo.InvariantCulture;


			// All content nests under one root element: ID, Type and LineItemIDs first, then the
			// subclass's own element, which the loaders look for as children of this root.
			dw.WriteStartElement("AShipDateExclusionMessage");

			//Base
			GetBaseSerialization(dw, CultureInfo);

			// Extended
			GetExtendedSerialization(dw, CultureInfo);

			dw.WriteEndElement();
			// Output is flushed and the writer closed before the builder is read; any unflushed
			// output would be missing from the returned string.
			dw.Flush();
			dw.Close();

			return saOut.ToString();
		}

		/// <summary>
		/// Get the base serialization of the Message
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="invariantCulture"></param>
		private void GetBaseSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			// ID
			writer.WriteElementString("ID", ID.ToString(invariantCulture));
			// Message type
			writer.WriteElementString("Type", Convert.ToByte(Type, invariantCulture).ToString());
			// List of LineItemIDs
			writer.WriteStartElement("LineItemIDs");
			// A null list still writes an empty LineItemIDs element, which reads back as an empty
			// list rather than null.
			if (LineItemIDs != null)
			{
				foreach (System.Guid LineItemID in LineItemIDs)
				{
					// Guid.ToString gives the default hyphenated form, which new Guid(string) in
					// LoadBaseSerialization parses back.
					writer.WriteElementString("LineItemID", LineItemID.ToString());
				}
			}
			writer.WriteEndElement();
		}

		/// <summary>
		/// Get the serialization of the extended data only
		/// </summary>
		/// <returns></returns>
		public virtual string GetExtendedSerialization()
		{
			// Produces only the subclass element, without the base root or base fields;
			// LoadExtendedSerialization(string) can read it because each subclass loader accepts
			// its own element as the root.
			StringBuilder saOut = new StringBuilder();
			XmlWriter dw = XmlWriter.Create(saOut, XmlSettingHelper.GetSettings());

			// Culture to use when serializing data, all times have to be in the same Culture
			IFormatProvider CultureInfo = System.Globalization.CultureInfo.InvariantCulture;

			GetExtendedSerialization(dw, CultureInfo);

			dw.Flush();
			dw.Close();

			return saOut.ToString();
		}

		/// <summary>
		/// When overriden it returns the ExtendedSerialization for the message
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="invariantCulture"></param>
		public abstract void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture);

		/// <summary>
		/// LoadSerialization from Serialize 
		/// </summary>
		/// <param name="serialization"></param>
		public void LoadSerialization(string serialization)
		{
			// Load only if there is data to work with
			if (!string.IsNullOrEmpty(serialization))
			{
				XmlDocument doc = new XmlDocument();
				// With no resolver set, XmlDocument does not fetch external DTDs or entities that
				// the input references.
				doc.XmlResolver = null;
				doc.LoadXml(serialization);

				// The root element is passed on, and both the base and extended loaders search
				// among its children.
				LoadSerialization(doc.DocumentElement);
			}
		}

		/// <summary>
		/// LoadSerialization from an XmlNode
		/// </summary>
		/// <param name="rootNode"></param>
		public void LoadSerialization(XmlNode rootNode)
		{
			// Culture to use when serializing data, all times have to be in the same Culture
			IFormatProvider CultureInfo = System.Globalization.CultureInfo.InvariantCulture;
			// Base fields load before extended ones; each loader sets only what it finds, so
			// missing elements leave current values unchanged.
			LoadBaseSerialization(rootNode, CultureInfo);
			LoadExtendedSerialization(rootNode, CultureInfo);
		}

		/// <summary>
		/// Load the base serialization of the Message
		/// </summary>
		/// <param name="rootNode"></param>
		/// <param name="invariantCulture"></param>
		private void LoadBaseSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			// ID
			XmlNode xn = rootNode.SelectSingleNode("ID");
			if (xn != null)
			{
				ID = Convert.ToInt64(xn.InnerText);
			}
			// Message Type
			xn = rootNode.SelectSingleNode("Type");
			if (xn != null)
			{
				// The text holds a byte value that is cast straight to the enum, matching the byte
				// form written by GetBaseSerialization.
				Type = (ShipDateExclusionTypes)Convert.ToByte(xn.InnerText);
			}
			// List of LineItemIDs
			xn = rootNode.SelectSingleNode("LineItemIDs");
			if (xn != null)
			{
				// A present LineItemIDs element replaces any existing list; each child's text must
				// be a GUID string, or the Guid constructor throws.
				LineItemIDs = new List<Guid>();
				foreach (XmlNode xnLineItemID in xn.ChildNodes)
				{
					LineItemIDs.Add(new System.Guid(xnLineItemID.InnerText));
				}
			}
		}

		/// <summary>
		/// Get the ExtendedSerialization from serialization and calls the ovveride load method passing it an XmlNode
		/// </summary>
		/// <param name="serialization"></param>
		public virtual void LoadExtendedSerialization(string serialization)
		{
			// Null or empty input leaves the object unchanged.
			if (!string.IsNullOrEmpty(serialization))
			{
				// Culture to use when serializing data, all times have to be in the same Culture
				IFormatProvider CultureInfo = System.Globalization.CultureInfo.InvariantCulture;

				XmlDocument doc = new XmlDocument();
				doc.XmlResolver = null;
				doc.LoadXml(serialization);

				LoadExtendedSerialization(doc.DocumentElement, CultureInfo);
			}
		}

		/// <summary>
		/// When ovveriden it loads the ExtendedSerialization from an xmlnode
		/// </summary>
		/// <param name="rootNode"></param>
		/// <param name="invariantCulture"></param>
		public abstract void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture);

		/// <summary>
		/// Serialize
		/// </summary>
		/// <param name="writer"></param>
		/// <param name="CalledFromParent"></param>
		/// <returns></returns>
		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// The version goes first so that LoadBinarySerialization can reject a mismatched
			// stream before reading anything else.
			writer.WriteOptimized(BinarySerializationVersion);

			// A single named presence flag; the load side builds the container with the same name
			// list before reading it.
			FENMEROBitContainerCollection oExists = new FENMEROBitContainerCollection(
				new List<string>()
				{
					"LineItemIDs"
				});

			// The flag is set only for a non-null, non-empty list, so null and empty both write no
			// GUID data. Example: an empty list on a ClientShipCalendarShipDateExclusionMessage
			// reads back as null, because that constructor leaves LineItemIDs unset.
			oExists["LineItemIDs"] = LineItemIDs != null && LineItemIDs.Count > 0;

			oExists.GetBinarySerialization(writer);

			if (oExists["LineItemIDs"])
			{
				writer.Write(BaseSerializationHelper.GetGuidBinarySerialization(ArrayList.Adapter(LineItemIDs)));
			}

			// After the flags, the stream holds the GUID block when flagged, then ID, then Type as
			// one byte, then the subclass data; LoadBinarySerialization reads in the same order.
			writer.WriteOptimized(ID);

			writer.Write(Convert.ToByte(Type));

			// Subclass fields are appended to the same writer, after all base fields.
			GetExtendedBinarySerialization(writer);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		/// <summary>
		/// Calls LoadExtendedBinarySerialization
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="CalledFromParent"></param>
		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			// A version mismatch throws before any field is read or assigned.
			if (reader.ReadOptimizedInt16() != BinarySerializationVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			FENMEROBitContainerCollection oExists = new FENMEROBitContainerCollection(
				new List<string>()
				{
					"LineItemIDs"
				});

			oExists.LoadBinarySerialization(reader);

			// When the flag is clear, the existing LineItemIDs value is kept, so what remains
			// depends on the subclass constructor.
			if (oExists["LineItemIDs"])
			{
				LineItemIDs = new List<Guid>();

				// The GUIDs come from a single byte array, the form that GetBinarySerialization
				// wrote with writer.Write.
				foreach (Guid LineItemID in BaseSerializationHelper.LoadGuidBinarySerialization(reader.ReadByteArray()))
				{
					LineItemIDs.Add(LineItemID);
				}
			}

			ID = reader.ReadOptimizedInt64();
			Type = (ShipDateExclusionTypes)reader.ReadByte();

			LoadExtendedBinarySerialization(reader);

			// Only a top-level load closes the reader; a parent that passes true keeps reading
			// from it.
			if (CalledFromParent == false)
			{
				reader.Close();
			}
		}

		/// <summary>
		/// When overriden serializes the message
		/// </summary>
		/// <param name="writer"></param>
		public abstract void GetExtendedBinarySerialization(SerializationWriter writer);

		/// <summary>
		/// When overriden loads a serialized message
		/// </summary>
		/// <param name="reader"></param>
		public abstract void LoadExtendedBinarySerialization(SerializationReader reader);

		/// <summary>
		/// Gets a copy of the AShipDateMessage
		/// </summary>
		/// <returns></returns>
		public virtual AShipDateExclusionMessage Clone()
		{
			// MemberwiseClone is shallow: the copy shares the same LineItemIDs list, so adding to
			// one changes both.
			return (AShipDateExclusionMessage)this.MemberwiseClone();
		}

		#region Display override
		/// <summary>
		/// Display
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			// The display text of any message is its subclass's GetMessage result.
			return this.GetMessage();
		}
		#endregion
	}

	public class ClientShipCalendarShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		/// <summary>
		/// Sets the type and the default resource text; LineItemIDs stays null until it is assigned
		/// or loaded.
		/// </summary>
		public ClientShipCalendarShipDateExclusionMessage()
			: base()
		{
			Type = ShipDateExclusionTypes.ClientShippingCalendar;
			Message = Strings.ClientShipCalendarShipDateExclusionMessage;
		}
		#endregion Constructors

		#region Properties
		// Message
		private string Message { get; set; }
		#endregion Properties

		#region Message
		public override string GetMessage()
		{
			return this.Message;
		}
		#endregion

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			// The element name must match the one LoadExtendedSerialization looks for.
			writer.WriteStartElement("ClientShipCalendarShipDateExclusionMessage");
			writer.WriteElementString("Message", this.Message);
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			// Accepts the element either as the root itself, as produced by
			// GetExtendedSerialization(), or as a child of the full message root, as produced by
			// GetSerialization.
			if (rootNode.Name == "ClientShipCalendarShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("ClientShipCalendarShipDateExclusionMessage");
			}

			// If the element is not found, the message keeps the text set by the constructor.
			if (xn != null)
			{
				// Message
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("Message");
				if (xnRemotingMessageXML != null)
				{
					Message = xnRemotingMessageXML.InnerText;
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			// The only extended binary field; LoadExtendedBinarySerialization reads it back as one
			// string.
			writer.Write(this.Message);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			this.Message = reader.ReadString();
		}
		#endregion
	}

	public class PKLeadTimeShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		/// <summary>
		/// Unlike the client calendar message, this one starts with an empty LineItemIDs list, so a
		/// binary load with no flagged IDs leaves it empty rather than null.
		/// </summary>
		public PKLeadTimeShipDateExclusionMessage()
			: base()
		{
			Type = ShipDateExclusionTypes.PKLeadTime;
			Message = Strings.PKLeadTimeShipDateExclusionMessage;
			LineItemIDs = new List<Guid>();
		}
		#endregion Constructors

		#region Properties
		// Message
		private string Message { get; set; }
		#endregion Properties

		#region Message
		public override string GetMessage()
		{
			return this.Message;
		}
		#endregion

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			writer.WriteStartElement("PKLeadTimeShipDateExclusionMessage");
			writer.WriteElementString("Message", this.Message);
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			// Uses the same lookup rule as the other subclasses: the element itself, or a child
			// with the same name.
			if (rootNode.Name == "PKLeadTimeShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("PKLeadTimeShipDateExclusionMessage");
			}

			if (xn != null)
			{
				// Message
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("Message");
				if (xnRemotingMessageXML != null)
				{
					Message = xnRemotingMessageXML.InnerText;
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			// Only the text is stored; Type and LineItemIDs travel in the base block.
			writer.Write(this.Message);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			this.Message = reader.ReadString();
		}
		#endregion
	}

	public class MasterShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		/// <summary>
		/// Type ShippingExclusionDate with its resource text; LineItemIDs is left null.
		/// </summary>
		public MasterShipDateExclusionMessage()
			: base()
		{
			Type = ShipDateExclusionTypes.ShippingExclusionDate;
			Message = Strings.MasterShipDateExclusionMessage;
		}
		#endregion Constructors

		#region Properties

		// Message
		private string Message { get; set; }

		#endregion Properties

		#region Message
		public override string GetMessage()
		{
			return this.Message;
		}
		#endregion

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			// The element name must match the lookup in LoadExtendedSerialization, or loading
			// silently keeps the constructor's text.
			writer.WriteStartElement("MasterShipDateExclusionMessage");
			writer.WriteElementString("Message", this.Message);
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			if (rootNode.Name == "MasterShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("MasterShipDateExclusionMessage");
			}

			if (xn != null)
			{
				// Message
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("Message");
				if (xnRemotingMessageXML != null)
				{
					Message = xnRemotingMessageXML.InnerText;
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			writer.Write(this.Message);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			this.Message = reader.ReadString();
		}
		#endregion
	}

	public class MinDaysFromTodayShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		/// <summary>
		/// The parameterless form gives a day count of 0 until a load sets it.
		/// </summary>
		public MinDaysFromTodayShipDateExclusionMessage()
			: this(0)
		{ }

		public MinDaysFromTodayShipDateExclusionMessage(int minDaysFromToday)
			: base()
		{
			MinDaysFromToday = minDaysFromToday;
			Type = ShipDateExclusionTypes.MinDaysFromToday;
		}
		#endregion Constructors

		#region Message
		public override string GetMessage()
		{
			// The resource string is formatted with MinDaysFromToday as its only argument, so the
			// text reflects the current count rather than a stored string.
			return string.Format(Strings.MinDaysFromTodayShipDateExclusionMessage, MinDaysFromToday);
		}
		#endregion

		#region Properties
		public int MinDaysFromToday { get; set; }
		#endregion Properties

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			writer.WriteStartElement("MinDaysFromTodayShipDateExclusionMessage");
			// Written with the invariant culture and read back with it in
			// LoadExtendedSerialization, so the number round-trips whatever the machine culture.
			writer.WriteElementString("MinDaysFromToday", MinDaysFromToday.ToString(invariantCulture));
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			if (rootNode.Name == "MinDaysFromTodayShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("MinDaysFromTodayShipDateExclusionMessage");
			}

			if (xn != null)
			{
				// Min Days From Today
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("MinDaysFromToday");
				if (xnRemotingMessageXML != null)
				{
					// Non-numeric text makes Convert.ToInt32 throw; an absent element keeps the
					// current value.
					MinDaysFromToday = Convert.ToInt32(xnRemotingMessageXML.InnerText, invariantCulture);
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			// Optimized integer form; the load side must read it with ReadOptimizedInt32.
			writer.WriteOptimized(MinDaysFromToday);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			MinDaysFromToday = reader.ReadOptimizedInt32();
		}
		#endregion
	}

	public class MaxDaysFromTodayShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		/// <summary>
		/// The parameterless form gives a day count of 0 until a load sets it.
		/// </summary>
		public MaxDaysFromTodayShipDateExclusionMessage()
			: this(0)
		{ }

		public MaxDaysFromTodayShipDateExclusionMessage(int maxDaysFromToday)
			: base()
		{
			MaxDaysFromToday = maxDaysFromToday;
			Type = ShipDateExclusionTypes.MaxDaysFromToday;
		}
		#endregion Constructors

		#region Message
		public override string GetMessage()
		{
			// Formatted from the resource string with MaxDaysFromToday as its only argument.
			return string.Format(Strings.MaxDaysFromTodayShipDateExclusionMessage, MaxDaysFromToday);
		}
		#endregion

		#region Properties
		public int MaxDaysFromToday { get; set; }
		#endregion Properties

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			writer.WriteStartElement("MaxDaysFromTodayShipDateExclusionMessage");
			// Invariant culture here matches the invariant parse in LoadExtendedSerialization.
			writer.WriteElementString("MaxDaysFromToday", MaxDaysFromToday.ToString(invariantCulture));
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			if (rootNode.Name == "MaxDaysFromTodayShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("MaxDaysFromTodayShipDateExclusionMessage");
			}

			if (xn != null)
			{
				// Max Days From Today Exceeded
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("MaxDaysFromToday");
				if (xnRemotingMessageXML != null)
				{
					// Non-numeric text makes Convert.ToInt32 throw; an absent element keeps the
					// current value.
					MaxDaysFromToday = Convert.ToInt32(xnRemotingMessageXML.InnerText, invariantCulture);
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			// Must stay paired with ReadOptimizedInt32 in LoadExtendedBinarySerialization.
			writer.WriteOptimized(MaxDaysFromToday);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			MaxDaysFromToday = reader.ReadOptimizedInt32();
		}
		#endregion
	}

	public class InvalidAssemblyStartDateShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		public InvalidAssemblyStartDateShipDateExclusionMessage()
			: base()
		{
			Type = ShipDateExclusionTypes.InvalidAssemblyStartDates;
			Message = Strings.InvalidAssemblyStartDateShipDateExclusionMessage;
			// Starts with an empty LineItemIDs list, so the list is not null after construction.
			LineItemIDs = new List<Guid>();
		}
		#endregion Constructors

		#region Properties
		// Message
		private string Message { get; set; }
		#endregion Properties

		#region Message
		public override string GetMessage()
		{
			return this.Message;
		}
		#endregion

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			writer.WriteStartElement("InvalidAssemblyStartDateShipDateExclusionMessage");
			writer.WriteElementString("Message", this.Message);
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			if (rootNode.Name == "InvalidAssemblyStartDateShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("InvalidAssemblyStartDateShipDateExclusionMessage");
			}

			if (xn != null)
			{
				// Message
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("Message");
				if (xnRemotingMessageXML != null)
				{
					// Replaces the constructor's resource text with the stored one.
					Message = xnRemotingMessageXML.InnerText;
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			writer.Write(this.Message);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			this.Message = reader.ReadString();
		}
		#endregion
	}

	public class InsufficientInventoryShipDateExclusionMessage : AShipDateExclusionMessage
	{
		#region Constructors
		/// <summary>
		/// Code and Location start as empty strings, so a new instance has no null values for them.
		/// </summary>
		public InsufficientInventoryShipDateExclusionMessage()
			: this(String.Empty, String.Empty)
		{ }

		public InsufficientInventoryShipDateExclusionMessage(string code, string location)
			: base()
		{
			Code = code;
			Location = location;
			Type = ShipDateExclusionTypes.InsufficientInventory;
			LineItemIDs = new List<Guid>();
		}
		#endregion Constructors

		#region Properties
		public string Code { get; set; }
		public string Location { get; set; }
		#endregion Properties

		#region Message
		public override string GetMessage()
		{
			// Code and Location are the two format arguments, in that order.
			return string.Format(Strings.InsufficientInventoryShipDateExclusionMessage, Code, Location);
		}
		#endregion

		#region Serialization
		public override void GetExtendedSerialization(XmlWriter writer, IFormatProvider invariantCulture)
		{
			writer.WriteStartElement("InsufficientInventoryShipDateExclusionMessage");
			writer.WriteElementString("Code", Code);
			writer.WriteElementString("Location", Location);
			writer.WriteEndElement();
		}

		public override void LoadExtendedSerialization(XmlNode rootNode, IFormatProvider invariantCulture)
		{
			XmlNode xn = null;

			if (rootNode.Name == "InsufficientInventoryShipDateExclusionMessage")
			{
				xn = rootNode;
			}
			else
			{
				xn = rootNode.SelectSingleNode("InsufficientInventoryShipDateExclusionMessage");
			}

			if (xn != null)
			{
				// Each of the two elements is optional on load; a missing one keeps its current
				// value.
				XmlNode xnRemotingMessageXML = xn.SelectSingleNode("Code");
				if (xnRemotingMessageXML != null)
				{
					this.Code = xnRemotingMessageXML.InnerText;
				}

				xnRemotingMessageXML = xn.SelectSingleNode("Location");
				if (xnRemotingMessageXML != null)
				{
					this.Location = xnRemotingMessageXML.InnerText;
				}
			}
		}
		#endregion serialization

		#region BinarySerialization
		public override void GetExtendedBinarySerialization(SerializationWriter writer)
		{
			// Code is written before Location; LoadExtendedBinarySerialization must read them in
			// this order.
			writer.Write(this.Code);
			writer.Write(this.Location);
		}

		public override void LoadExtendedBinarySerialization(SerializationReader reader)
		{
			this.Code = reader.ReadString();
			this.Location = reader.ReadString();
		}
		#endregion
	}
}
