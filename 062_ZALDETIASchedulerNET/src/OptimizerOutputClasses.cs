/*
 * Models the output of a cutting optimizer: each MaterialCut is one stock length with a profile
 * and the CutPart pieces taken from it, and a MaterialCutList collects them. Every level
 * serializes to XML by writing its own elements and embedding its children's XML text with
 * WriteRaw. It loads by reparsing each child's OuterXml through that child's own
 * LoadSerialization. Doubles are written with the invariant culture, so the decimal separator does
 * not follow the machine's settings. MaterialCut also sums its parts' lengths, both in total and
 * for scrap only.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// One piece cut from stock; its string fields start as empty strings, so a new part serializes
	/// with empty elements and a non-null Color.
	/// </summary>
	public class CutPart : MarshalByRefObject
	{
		private string m_sMaterialName = "";
		private string m_sIDNumber = "";
		private string m_sBinLocation = "";
		private string m_sOrderNumber = "";
		private string m_sProfileID = "";
		private string m_sComment = "";
		private string m_sStyle1 = "";
		private string m_sStyle2 = "";
		private string m_sColor=string.Empty;
		private int		m_iIndex;
		private int		m_iFrameNum;
		private int		m_iSashNum;
		private double		m_fLength;
		private int		m_iQty;
		private bool	m_bScrap;
		private string	m_sCode="";
		private string	m_sModelNumber="";
		private string	m_sPartNumber="";
		private string m_sOriginalRepeatCount="";

		private double m_dStockLength;

		public double StockLength
		{
			get{ return m_dStockLength; }
			set{ m_dStockLength = value; }
		}


		public string OriginalRepeatCount 
		{
			get {return m_sOriginalRepeatCount;}
			set {m_sOriginalRepeatCount = value;}
		}
		public string PartNumber
		{
			get { return m_sPartNumber; }
			set{m_sPartNumber = value;}
		}
		public string ModelNumber
		{
			get{return m_sModelNumber;}
			set{m_sModelNumber = value;}
		}
		public string Code
		{
			get{return m_sCode;}
			set{m_sCode = value;}
		}

		public int Index
		{
			get{ return m_iIndex; }
			set{ m_iIndex = value; }
		}

		public int FrameNumber
		{
			get{ return m_iFrameNum; }
			set{ m_iFrameNum = value; }
		}
		
		public int SashNumber
		{
			get{ return m_iSashNum; }
			set{ m_iSashNum = value; }
		}
		
		public string MaterialName
		{
			get{ return m_sMaterialName; }
			set{ m_sMaterialName = value; }
		}

		public string IDNumber
		{
			get{ return m_sIDNumber; }
			set{ m_sIDNumber = value; }
		}

		public string BinLocation
		{
			get{ return m_sBinLocation; }
			set{ m_sBinLocation = value; }
		}

		public string OrderNumber
		{
			get{ return m_sOrderNumber; }
			set{ m_sOrderNumber = value; }
		}

		public string ProfileID
		{
			get{ return m_sProfileID; }
			set{ m_sProfileID = value; }
		}

		public string Comment
		{
			get{ return m_sComment; }
			set{ m_sComment = value; }
		}

		public string Style1
		{
			get{ return m_sStyle1; }
			set{ m_sStyle1 = value; }
		}

		public string Style2 
		{
			get{ return m_sStyle2; }
			set{ m_sStyle2 = value; }
		}
		public string Color
		{
			get{ return m_sColor; }
			set{ m_sColor = value; }
		}


		public double Length
		{
			get{ return m_fLength; }
			set{ m_fLength = value; }
		}

		public int Qty
		{
			get{ return m_iQty; }
			set{ m_iQty = value; }
		}

		public bool IsScrap
		{
			get{ return m_bScrap; }
			set{ m_bScrap = value; }
		}


		public CutPart CloneMe()
		{
			// Builds a new part and sets its fields one by one from this part's properties;
			// strings are shared references, which strings' immutability makes harmless.
			CutPart part = new CutPart();

			part.MaterialName    = this.MaterialName;
			part.IDNumber        = this.IDNumber;
			part.BinLocation     = this.BinLocation;
			part.OrderNumber     = this.OrderNumber;
			part.ProfileID       = this.ProfileID;
			part.Comment         = this.Comment;
			part.Style1          = this.Style1;
			part.Style2          = this.Style2;
			part.Length          = this.Length;
			part.Qty             = this.Qty;
			part.IsScrap         = this.IsScrap;
			part.Index           = this.Index;
			part.FrameNumber     = this.FrameNumber;
			part.SashNumber      = this.SashNumber;
			part.Color           = this.Color;
			return part;
		}

		public string	GetSerialization()
		{
			StringBuilder	sb = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			// Element order here does not matter to LoadSerialization, which finds each child by
			// name.
			writer.WriteStartElement("CutPart");
		
			// Only Length is formatted with fmt; the integers and the bool use plain ToString()
			// and are read back with int.Parse and bool.Parse.
			System.IFormatProvider fmt = CultureInfo.InvariantCulture;

			writer.WriteStartElement("MaterialName");
			writer.WriteString(m_sMaterialName);
			writer.WriteEndElement();

			writer.WriteStartElement("IDNumber");
			writer.WriteString(m_sIDNumber);
			writer.WriteEndElement();

			writer.WriteStartElement("BinLocation");
			writer.WriteString(m_sBinLocation);
			writer.WriteEndElement();

			writer.WriteStartElement("OrderNumber");
			writer.WriteString(m_sOrderNumber);
			writer.WriteEndElement();

			writer.WriteStartElement("ProfileID");
			writer.WriteString(m_sProfileID);
			writer.WriteEndElement();

			writer.WriteStartElement("Comment");
			writer.WriteString(m_sComment);
			writer.WriteEndElement();

			writer.WriteStartElement("Style1");
			writer.WriteString(m_sStyle1);
			writer.WriteEndElement();

			writer.WriteStartElement("Style2");
			writer.WriteString(m_sStyle2);
			writer.WriteEndElement();

			writer.WriteStartElement("Length");
			writer.WriteString(m_fLength.ToString(fmt));
			writer.WriteEndElement();

			writer.WriteStartElement("Qty");
			writer.WriteString(m_iQty.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("IsScrap");
			// bool.ToString writes True or False, which bool.Parse accepts on load.
			writer.WriteString(m_bScrap.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("Index");
			writer.WriteString(m_iIndex.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("FrameNumber");
			writer.WriteString(m_iFrameNum.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("SashNumber");
			writer.WriteString(m_iSashNum.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("Color");
			writer.WriteString(m_sColor.ToString());
			writer.WriteEndElement();

			writer.WriteEndElement();

			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string s)
		{
			XmlDocument	doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(s);

			XmlNode pNode = doc.DocumentElement;
			System.IFormatProvider fmt = CultureInfo.InvariantCulture;

			XmlNode attNode;
			attNode = pNode.FirstChild;

			// A CultureInfo attribute on the first child element, if present, changes the culture
			// used to parse Length; GetSerialization never writes one. If there is no first child,
			// it has no attributes, or the culture name is not recognized, the exception is
			// swallowed and the invariant culture stays.
			try
			{
				for (int i=0; i < attNode.Attributes.Count; i++)
				{
					if (attNode.Attributes[i].Name == "CultureInfo")
					{
						fmt = new CultureInfo(attNode.Attributes[i].Value);
					}
				}
			}
			catch {}

			// Every element except Color must be present: SelectSingleNode returns null for a
			// missing one and reading InnerText throws. Example: <Length>12.5</Length> parses to
			// 12.5 under the invariant culture.
			m_sMaterialName = pNode.SelectSingleNode("MaterialName").InnerText;
			m_sIDNumber = pNode.SelectSingleNode("IDNumber").InnerText;
			m_sBinLocation = pNode.SelectSingleNode("BinLocation").InnerText;
			m_sOrderNumber = pNode.SelectSingleNode("OrderNumber").InnerText;
			m_sProfileID = pNode.SelectSingleNode("ProfileID").InnerText;
			m_sComment = pNode.SelectSingleNode("Comment").InnerText;
			m_sStyle1 = pNode.SelectSingleNode("Style1").InnerText;
			m_sStyle2 = pNode.SelectSingleNode("Style2").InnerText;
			m_fLength = double.Parse(pNode.SelectSingleNode("Length").InnerText,fmt);
			m_iQty = int.Parse(pNode.SelectSingleNode("Qty").InnerText);
			m_bScrap = bool.Parse(pNode.SelectSingleNode("IsScrap").InnerText);
			m_iIndex = int.Parse(pNode.SelectSingleNode("Index").InnerText);
			m_iFrameNum = int.Parse(pNode.SelectSingleNode("FrameNumber").InnerText);
			m_iSashNum = int.Parse(pNode.SelectSingleNode("SashNumber").InnerText);
			// Color is optional on load, so XML without it keeps the previous value, the empty
			// default on a new part.
			XmlNode colorNode = pNode.SelectSingleNode("Color");
			if (colorNode != null)
			{
				m_sColor = colorNode.InnerText;
			}
		}
	}

	public class MaterialCutList : List<MaterialCut>
	{
		#region Public Methods

		public string	GetSerialization()
		{
			StringBuilder	sb = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("MaterialCutList");
			for (int i=0; i < Count;i++)
			{
				// Every item of a List<MaterialCut> passes the as cast; a null entry throws when
				// its GetSerialization is called.
				MaterialCut m = this[i] as MaterialCut;
				writer.WriteRaw(m.GetSerialization());
			}
			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string s)
		{
			XmlDocument doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(s);

			XmlNode pNode = doc.DocumentElement;

			// Each child element is turned back into text with OuterXml and parsed again as its
			// own document by MaterialCut; results are appended to the existing list.
			foreach(XmlNode n in pNode.ChildNodes)
			{
				MaterialCut m = new MaterialCut();
				m.LoadSerialization(n.OuterXml);
				Add(m);
			}
		}

		#endregion
	}

	/// <summary>
	/// A stock bar of MaterialLength with the parts cut from it; TotalLength holds whatever was
	/// last assigned or computed by CalculateTotalLength.
	/// </summary>
	public class MaterialCut : MarshalByRefObject
	{
		private double m_fMaterialCutLength;  // the amount of material cut off.
		private double m_fMaterialLength;  // length of the stock that should be cut off.
		private string m_sProfileID;          // profile ID number
		private CutPartsList m_oCuts;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public MaterialCut()
		{
			// MaterialLength is left at its default of 0 here.
			m_fMaterialCutLength = 0;
			m_sProfileID = string.Empty;
			m_oCuts = new CutPartsList();
		}

		/// <summary>
		/// Constructor
		/// </summary>
		public MaterialCut(double length)
		{
			// set the length
			m_fMaterialLength = length;
			// TotalLength stays 0 until CalculateTotalLength runs or it is assigned.
			m_sProfileID = string.Empty;
			m_oCuts = new CutPartsList();
		}

		#region Properties

		/// <summary>
		/// get/set Cuts
		/// </summary>
		public CutPartsList Cuts
		{
			get{ return m_oCuts; }
			set{ m_oCuts = value; }
		}

		/// <summary>
		/// get/set profile id
		/// </summary>
		public string ProfileID
		{
			get{ return m_sProfileID; }
			set{ m_sProfileID = value; }
		}

		/// <summary>
		/// get/set total length
		/// </summary>
		public double TotalLength
		{
			get{ return m_fMaterialCutLength; }
			set{ m_fMaterialCutLength = value; }
		}

		/// <summary>
		/// get/set material length
		/// </summary>
		public double MaterialLength
		{
			get{ return m_fMaterialLength; }
			set{ m_fMaterialLength = value; }
		}


		#endregion

		#region Methods

		/// <summary>
		/// Recomputes from scratch on each call and stores the sum in TotalLength as well as
		/// returning it. Example: cuts of 30.5, 40 and 10 give 80.5; with no cuts the result is 0.
		/// </summary>
		public double CalculateTotalLength()
		{
			m_fMaterialCutLength = 0.0;
			for(int i=0;i<Cuts.Count;i++)
			{
				CutPart cutPart = Cuts[i];
				m_fMaterialCutLength += cutPart.Length;
			}
			return m_fMaterialCutLength;
		}

		/// <summary>
		/// Adds only parts flagged IsScrap and stores nothing; with the cuts above and the 10 piece
		/// marked scrap, the result is 10.
		/// </summary>
		public double CalculateScrapAmount()
		{
			double scrapLen = 0.0;
			for(int i=0;i<Cuts.Count;i++)
			{
				CutPart part = Cuts[i];
				if (part.IsScrap)
				{
					scrapLen += part.Length;
				}
			}
			return scrapLen;
		}

		/// <summary>
		/// TotalLength is not written, so after a load it is 0 until CalculateTotalLength is
		/// called.
		/// </summary>
		public string	GetSerialization()
		{
			StringBuilder	sb = new StringBuilder();
			XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("MaterialCut");
			System.IFormatProvider fmt = CultureInfo.InvariantCulture;

			writer.WriteStartElement("MaterialLength");
			writer.WriteString(m_fMaterialLength.ToString(fmt));
			writer.WriteEndElement();

			// The element is named Profile, not ProfileID; LoadSerialization reads the same name.
			writer.WriteStartElement("Profile");
			writer.WriteString(m_sProfileID);
			writer.WriteEndElement();

			writer.WriteStartElement("CutParts");
			for (int i=0; i < m_oCuts.Count;i++)
			{
				CutPart p = (CutPart)m_oCuts[i];
				// Each part's complete CutPart element is embedded raw under CutParts.
				writer.WriteRaw(p.GetSerialization());
			}
			writer.WriteEndElement();

			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string s)
		{
			XmlDocument	doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(s);

			XmlNode pNode = doc.DocumentElement;
			System.IFormatProvider fmt = CultureInfo.InvariantCulture;

			XmlNode attNode;
			// The culture override is looked up on the first child, which GetSerialization writes
			// as MaterialLength without attributes; any failure leaves the invariant culture.
			attNode = pNode.FirstChild;

			try
			{
				for (int i=0; i < attNode.Attributes.Count; i++)
				{
					if (attNode.Attributes[i].Name == "CultureInfo")
					{
						fmt = new CultureInfo(attNode.Attributes[i].Value);
					}
				}
			}
			catch {}

			m_fMaterialLength = double.Parse(pNode.SelectSingleNode("MaterialLength").InnerText,fmt);
			m_sProfileID = pNode.SelectSingleNode("Profile").InnerText;

			XmlNode cuts = pNode.SelectSingleNode("CutParts");
			// Every child of CutParts is reparsed as a CutPart and appended to Cuts without
			// clearing it; a missing CutParts element leaves cuts null and the foreach throws.
			foreach (XmlNode n in cuts)
			{
				CutPart p = new CutPart();
				p.LoadSerialization(n.OuterXml);
				Cuts.Add(p);
			}
		}

	
		#endregion
	}
}
