/*
 * A small named record of name, integer ID, FOB value and quantity that round-trips through XML,
 * plus a list of them with lookup by name and whole-list serialization. NameInt writes a
 * clsNameInt element whose children each carry one attribute, and reads them back by position.
 * NameIntList wraps each item's XML inside a clsNameInts element and on load rebuilds one NameInt
 * per child. Because NameInt derives from MarshalByRefObject, it can be used by reference across
 * application domains.
 */
using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.Security;
using System.Security.Cryptography;
using System.Text;
using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.SchedulerNET
{
	public class NameInt : MarshalByRefObject
	{
		const int SerializationVersion = 1;
		private int iID;
		private string sName;
		private int m_QuantityValue;
		private FOB		eFOB;

		#region Constructor

		public NameInt()
		{
			iID = 0;
			sName = string.Empty;
			eFOB = 0;
			m_QuantityValue = 0;
		}
		#endregion

		#region Override Methods

		/// <summary>
		/// Returning null gives the remoting infrastructure no lease, so a remoted instance is not
		/// released on a lease timeout and lives as long as its application domain.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}
		#endregion

		#region Property

		public string Name
		{
			get{return sName;}
			set{sName = value;}
		}

		public int QuantityValue
		{
			get{return m_QuantityValue;}
			set{m_QuantityValue = value;}
		}

		public int ID
		{
			get{return iID;}
			set{iID = value;}
		}

		public FOB FOB
		{
			get{return eFOB;}
			set{eFOB = value;}
		}

		#endregion

		#region Public Method

		public override string ToString()
		{
			return Name;
		}

		/// <summary>
		/// Method that returns serialization represents this class 
		/// </summary>
		/// <returns></returns>
		public string GetSerialization()
		{
			StringBuilder s = new StringBuilder();
			XmlWriter	writer = XmlWriter.Create(s, XmlSettingHelper.GetSettings());
			writer.WriteStartElement("clsNameInt");
			// The Version attribute is written, but LoadSerialization never reads it.
			writer.WriteAttributeString("Version",SerializationVersion.ToString());

			writer.WriteStartElement("name", null);
			writer.WriteAttributeString("Value", sName );
			writer.WriteEndElement();

			writer.WriteStartElement("int", null);
			writer.WriteAttributeString("Value", iID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("fob", null);
			// The FOB enum is stored as its integer value and cast back on load.
			writer.WriteAttributeString("Value", ((int)FOB).ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("quantityvalue", null);
			// This attribute is named QuantityValue rather than Value; loading still finds it
			// because values are read by position, not by name.
			writer.WriteAttributeString("QuantityValue", QuantityValue.ToString());
			writer.WriteEndElement();

			writer.WriteEndElement();

			writer.Flush();
			writer.Close();
			return s.ToString();
		}
		/// <summary>
		/// Method that perform the loading for serialized string
		/// </summary>
		/// <param name="serialization"></param>
		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			// A null resolver stops LoadXml from fetching external entities or DTDs the text
			// refers to.
			doc.XmlResolver = null;
			doc.LoadXml(serialization);
			LoadSerialization(doc.DocumentElement);
		}

		/// <summary>
		/// Method that perform the loading for serialized node 
		/// </summary>
		/// <param name="node"></param>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode snode;
			snode = node.SelectSingleNode("name");
			// A missing child element or attribute leaves node or Item(0) null and the read
			// throws; non-numeric text makes Convert.ToInt32 throw, with fields set earlier in
			// this method already changed.
			sName = GetAttrValue(snode,0);

			snode = node.SelectSingleNode("int");
			iID = Convert.ToInt32(GetAttrValue(snode,0));

			snode = node.SelectSingleNode("fob");
			FOB = (FOB)Convert.ToInt32(GetAttrValue(snode,0));

			snode = node.SelectSingleNode("quantityvalue");
			QuantityValue = Convert.ToInt32(GetAttrValue(snode,0));
		}

		#endregion

		#region Private Method

		private string GetAttrValue(System.Xml.XmlNode node, int Count)
		{
			System.Xml.XmlNamedNodeMap atts = node.Attributes;
			return atts.Item(Count).Value;
		}

		#endregion
	}

	public class NameIntList : List<NameInt>
	{
		const int SerializationVersion = 1;

		/// <summary>
		/// Redeclares the int indexer with new; it only forwards to the base list.
		/// </summary>
		public new NameInt this[int indexin] 
		{
			get{ return base[indexin]; }
			set{ base[indexin] = value; }
		}

		public NameInt this[string name] 
		{
			get
			{ 
				// Returns the first item whose Name matches exactly with case-sensitive ==, or
				// null when none does.
				foreach(NameInt v in this)
				{
					if(v.Name==name)
						return v;
				}

				return null;
			}
			set
			{ 
				// Replaces every item with that name, not just the first; when none matches, the
				// list is unchanged and value is not added.
				for(int i=0; i < Count; i++)
				{
					NameInt nI = this[i] as NameInt;
					if(nI.Name==name)
						this[i] = value; 
				}
			}
		}
		/// <summary>
		/// Get the serialized string to represents this NameIntList
		/// </summary>
		/// <returns>string</returns>
		public string GetSerialization()
		{
			StringBuilder	sb = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("clsNameInts");
			writer.WriteAttributeString("Version",SerializationVersion.ToString());

			foreach(NameInt NI in this)
			{
				// WriteRaw inserts each item's XML text as it stands, so the list document nests
				// complete clsNameInt elements.
				writer.WriteRaw(NI.GetSerialization());
			}
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Method that perform loading for serialized string
		/// </summary>
		/// <param name="sXML"></param>
		public void LoadSerialization(string sXML)
		{
			XmlDocument	doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(sXML);

			XmlNode NIL = doc.DocumentElement;
			// Items are appended to whatever the list already holds, since it is not cleared
			// first; every child node, whatever its name, is read as a NameInt.
			foreach(XmlNode node in NIL.ChildNodes)
			{
				NameInt NI	= new NameInt();
				NI.LoadSerialization(node);
				Add(NI);
			}
		}
	}
}
