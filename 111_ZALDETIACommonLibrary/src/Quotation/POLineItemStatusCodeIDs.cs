/*
 * Carries the two status code IDs of one PO line item, keyed by that item's Guid, plus a list of
 * such entries for a whole quote. Each entry has an XML form (SC1, SC2, POID) and a versioned
 * binary form. The list wraps the entries' XML and copies their codes back onto a quotation's line
 * items by matching Guids.
 */
using System;
using System.Text;
using System.Xml;
namespace ZALDETIA.CommonLibrary.Quotation
{
	public class POLineItemStatusCodeIDs : WELLERIABinarySerialization
	{
		/// <summary>
		/// Binary version number; LoadBinarySerialization throws on any other value.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		private int m_iStatusCode1ID;
		private int m_iStatusCode2ID;
		private Guid m_gPOLineItemID;


		public int StatusCode1ID
		{
			get
			{
				return m_iStatusCode1ID;
			}
			set
			{
				m_iStatusCode1ID=value;
			}
		}

		public int StatusCode2ID
		{
			get
			{
				return m_iStatusCode2ID;
			}
			set
			{
				m_iStatusCode2ID=value;
			}
		}

		public Guid POLineItemID
		{
			get
			{
				return m_gPOLineItemID;
			}
			set
			{
				m_gPOLineItemID=value;
			}
		}

		/// <summary>
		/// -1 in both codes and an empty Guid mark an entry that is not filled yet.
		/// </summary>
		public POLineItemStatusCodeIDs()
		{
			StatusCode1ID=-1;
			StatusCode2ID=-1;
			m_gPOLineItemID=Guid.Empty;
		}

		public POLineItemStatusCodeIDs(int IDValue1,int IDValue2)
		{
			StatusCode1ID=IDValue1;
			StatusCode2ID=IDValue2;
			m_gPOLineItemID=Guid.Empty;
		}

		public POLineItemStatusCodeIDs(ZALDETIA.CommonLibrary.Quotation.clsPOLineItem oPOLineItem)
		{
			m_gPOLineItemID=oPOLineItem.POLineItemID;
			this.StatusCode1ID=oPOLineItem.StatusCode1;
			this.StatusCode2ID=oPOLineItem.StatusCode2;
		}


		#region Serialization

		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());

			myXmlTextWriter.WriteStartElement("POStatusCodesForLI");

			myXmlTextWriter.WriteStartElement("SC1");
			myXmlTextWriter.WriteString(StatusCode1ID.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("SC2");
			myXmlTextWriter.WriteString(StatusCode2ID.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("POID");
			myXmlTextWriter.WriteString(POLineItemID.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument myDoc=new XmlDocument();
			myDoc.LoadXml(serialization);			
			LoadSerialization(myDoc.DocumentElement);
		}

		/// <summary>
		/// SC1, SC2 and POID must all be present: for a missing node SelectSingleNode returns null
		/// and reading InnerText throws. int.Parse or the Guid constructor throw on malformed text.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{
			XmlNode  myNode;
			myNode=node.SelectSingleNode("SC1");
			StatusCode1ID=int.Parse(myNode.InnerText);			

			myNode=node.SelectSingleNode("SC2");
			StatusCode2ID=int.Parse(myNode.InnerText);			

			myNode=node.SelectSingleNode("POID");
			POLineItemID=new Guid(myNode.InnerText);					
		}
		#endregion

		#region WELLERIABinarySerialization implementation

		/// <summary>
		/// The field order here (version, code 1, code 2, Guid) must match LoadBinarySerialization.
		/// </summary>
		protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);
			writer.WriteOptimized(m_iStatusCode1ID);			
			writer.WriteOptimized(m_iStatusCode2ID);			
			writer.WriteOptimized(m_gPOLineItemID);			
			
			return WeltaRia.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
		{
			if(reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception("Version mismatch - verify that client & server have same DLL versions");


			m_iStatusCode1ID=reader.ReadOptimizedInt32();
			m_iStatusCode2ID=reader.ReadOptimizedInt32();
			m_gPOLineItemID=reader.ReadOptimizedGuid();

			// The reader is closed only when this is the top-level call.
			if(!CalledFromParent)
				reader.Close();
		}

		#endregion
	}

	public class AllPOLineItemStatusIDsForQuote : WELLERIABinarySerializationList<POLineItemStatusCodeIDs>
	{
		private const short m_iBinarySerializeVersion = 1;

		public AllPOLineItemStatusIDsForQuote()
		{
		}

		/// <summary>
		/// Walks every line item of every master, and through StoreInLI their nested line items,
		/// copying the status codes from matching entries.
		/// </summary>
		public void StoreInQuote(ref clsQuotation oQuote)
		{
			foreach(clsLineItemMaster oLIM in oQuote.LineItemMasters)
			{
				for(int x=0;x<oLIM.LineItems.Count;x++)
				{
					clsLineItem oLI=(clsLineItem)oLIM.LineItems[x];
					StoreInLI(ref oLI);
					oLIM.LineItems[x]=oLI;
				}
				
			}
		}

		private void StoreInLI(ref clsLineItem li)
		{
			foreach(POLineItemStatusCodeIDs myID in this)
			{
				// When several entries share a Guid, each match overwrites the codes, so the last
				// one in the list wins; a line item with no matching entry keeps its codes.
				if(li.POLineItem.POLineItemID==myID.POLineItemID)
				{
					li.POLineItem.StatusCode1=myID.StatusCode1ID;
					li.POLineItem.StatusCode2=myID.StatusCode2ID;
				}
			}

			// Recurses into child line items at any depth, writing each back into its slot after
			// the ref call.
			for(int x=0;x<li.LineItems.Count;x++)
			{
				clsLineItem li2=li.LineItems[x];
				StoreInLI(ref li2);
				li.LineItems[x]=li2;
			}
		}

		#region Serialization
		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());

			myXmlTextWriter.WriteStartElement("POStatusIDsForQuote");
			foreach(POLineItemStatusCodeIDs myID in this)
			{
				// Each entry's XML string is inserted as is, without escaping, inside the wrapper
				// element.
				myXmlTextWriter.WriteRaw(myID.GetSerialization());
			}
			
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}	
		
		/// <summary>
		/// Entries are appended to what the list already holds; each child node of the root becomes
		/// one entry, parsed by the XmlNode overload.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			XmlDocument myDoc=new XmlDocument();
			myDoc.LoadXml(sXML);			

			foreach(XmlNode myNode in myDoc.DocumentElement.ChildNodes)
			{
				POLineItemStatusCodeIDs myID=new POLineItemStatusCodeIDs(-1,-1);
				myID.LoadSerialization(myNode);
				this.Add(myID);
			}
		}
		#endregion


		/// <summary>
		/// These overrides give the base list class the version and element type for its binary
		/// form.
		/// </summary>
		protected override short BinarySerializeVersion { get { return m_iBinarySerializeVersion; } }
		protected override Type ChildObjectType { get { return typeof(POLineItemStatusCodeIDs); } }

	}
}
