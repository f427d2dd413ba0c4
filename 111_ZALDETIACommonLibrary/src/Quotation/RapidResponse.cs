/*
 * Three lookup kinds, category, reason and type, each pair a plain ID-and-name class with an
 * ArrayList-based list. The list finds items by ID or by name and writes itself as XML. Each item
 * writes an element with ID and Name children, and its list writes a wrapper element with the
 * items' XML inserted raw. Only writing to XML is done here.
 */
using System;
using System.Collections;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Quotation
{
	/// <summary>
	/// A plain ID-and-name holder; ToString returns Name, so it is null when no name has been set.
	/// </summary>
	public class RapidResponseCategory
	{
		private int m_iID;
		private string m_sName;


		#region Public Properties

		public int ID
		{
			get{return this.m_iID;}
			set{this.m_iID=value;}
		}

		public string Name
		{
			get{return this.m_sName;}
			set{this.m_sName=value;}
		}

		#endregion

		public override string ToString()
		{
			return this.m_sName;
		}

		#region Serialization
		
		/// <summary>
		/// Builds a standalone XML string; for example, ID 7 with Name "Late" gives an ID element
		/// with text "7" and a Name element with text "Late".
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());
			System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;

			myXmlTextWriter.WriteStartElement("RapidResponseCategory");

				myXmlTextWriter.WriteStartElement("ID");
				myXmlTextWriter.WriteString(this.ID.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Name");
				myXmlTextWriter.WriteString(this.Name);
				myXmlTextWriter.WriteEndElement();
		
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}

		#endregion

	}

	/// <summary>
	/// An untyped ArrayList: the lookups and GetSerialization cast every element, so an element of
	/// any other type makes them throw InvalidCastException.
	/// </summary>
	public class RapidResponseCategoryList : ArrayList
	{
		/// <summary>
		/// Linear scan that returns the first item with the given ID, or null when none matches; a
		/// later duplicate ID is never returned.
		/// </summary>
		public RapidResponseCategory FindRapidResponse(int ID)
		{
			RapidResponseCategory oRR=null;
			foreach(RapidResponseCategory myCategory in this)
			{
				if(myCategory.ID==ID)
				{
					oRR=myCategory;
					break;
				}
			}
			return oRR;

		}

		/// <summary>
		/// Matches by name, ignoring case, by lowering both sides in the current culture, so "late"
		/// finds an item named "Late". A null argument throws, and so does an item with a null Name
		/// that is checked before a match is found.
		/// </summary>
		public RapidResponseCategory FindRapidResponse(string Name)
		{
			RapidResponseCategory oRR=null;
			string sName=Name.ToLower();
			foreach(RapidResponseCategory myCategory in this)
			{
				if(myCategory.Name.ToLower()==sName)
				{
					oRR=myCategory;
					break;
				}
			}
			return oRR;

		}

		#region Serialization

		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());

			myXmlTextWriter.WriteStartElement("RapidResponseCategoryList");
			foreach(RapidResponseCategory myCategory in this)
			{
				// Each item's XML string is inserted raw inside the wrapper element.
				myXmlTextWriter.WriteRaw(myCategory.GetSerialization());
			}
			
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}
		#endregion
	}

	/// <summary>
	/// Same layout and ToString rule as RapidResponseCategory.
	/// </summary>
	public class RapidResponseReason
	{
		private int m_iID;
		private string m_sName;


		#region Public Properties

		public int ID
		{
			get{return this.m_iID;}
			set{this.m_iID=value;}
		}

		public string Name
		{
			get{return this.m_sName;}
			set{this.m_sName=value;}
		}

		#endregion

		public override string ToString()
		{
			return this.m_sName;
		}

		#region Serialization
		
		/// <summary>
		/// Same output shape as the category writer, under a RapidResponseReason element.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());
			System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;

			myXmlTextWriter.WriteStartElement("RapidResponseReason");

				myXmlTextWriter.WriteStartElement("ID");
				myXmlTextWriter.WriteString(this.ID.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Name");
				myXmlTextWriter.WriteString(this.Name);
				myXmlTextWriter.WriteEndElement();
		
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}

		#endregion

	}

	/// <summary>
	/// Same cast, lookup and serialization rules as RapidResponseCategoryList, for reasons.
	/// </summary>
	public class RapidResponseReasonList : ArrayList
	{
		public RapidResponseReason FindRapidResponse(int ID)
		{
			RapidResponseReason oRR=null;
			foreach(RapidResponseReason myReason in this)
			{
				if(myReason.ID==ID)
				{
					oRR=myReason;
					break;
				}
			}
			return oRR;

		}

		/// <summary>
		/// Same case-insensitive matching by name as the category list, with the same null cases.
		/// </summary>
		public RapidResponseReason FindRapidResponse(string Name)
		{
			RapidResponseReason oRR=null;
			string sName=Name.ToLower();
			foreach(RapidResponseReason myReason in this)
			{
				if(myReason.Name.ToLower()==sName)
				{
					oRR=myReason;
					break;
				}
			}
			return oRR;

		}

		#region Serialization

		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());

			myXmlTextWriter.WriteStartElement("RapidResponseReasonList");
			foreach(RapidResponseReason myReason in this)
			{
				myXmlTextWriter.WriteRaw(myReason.GetSerialization());
			}
			
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}
		#endregion
	}

	/// <summary>
	/// Same layout and ToString rule as RapidResponseCategory.
	/// </summary>
	public class RapidResponseType
	{
		private int m_iID;
		private string m_sName;


		#region Public Properties

		public int ID
		{
			get{return this.m_iID;}
			set{this.m_iID=value;}
		}

		public string Name
		{
			get{return this.m_sName;}
			set{this.m_sName=value;}
		}

		#endregion

		public override string ToString()
		{
			return this.m_sName;
		}

		#region Serialization
		
		/// <summary>
		/// Same output shape as the category writer, under a RapidResponseType element.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());
			System.Globalization.CultureInfo ci = System.Globalization.CultureInfo.InvariantCulture;

			myXmlTextWriter.WriteStartElement("RapidResponseType");

				myXmlTextWriter.WriteStartElement("ID");
				myXmlTextWriter.WriteString(this.ID.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteStartElement("Name");
				myXmlTextWriter.WriteString(this.Name);
				myXmlTextWriter.WriteEndElement();
		
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}

		#endregion

	}

	/// <summary>
	/// Same cast, lookup and serialization rules as RapidResponseCategoryList, for types.
	/// </summary>
	public class RapidResponseTypeList : ArrayList
	{
		public RapidResponseType FindRapidResponse(int ID)
		{
			RapidResponseType oRR=null;
			foreach(RapidResponseType myType in this)
			{
				if(myType.ID==ID)
				{
					oRR=myType;
					break;
				}
			}
			return oRR;

		}

		/// <summary>
		/// Same case-insensitive matching by name as the category list, with the same null cases.
		/// </summary>
		public RapidResponseType FindRapidResponse(string Name)
		{
			RapidResponseType oRR=null;
			string sName=Name.ToLower();
			foreach(RapidResponseType myType in this)
			{
				if(myType.Name.ToLower()==sName)
				{
					oRR=myType;
					break;
				}
			}
			return oRR;

		}

		#region Serialization

		public string GetSerialization()
		{
			StringBuilder mySB=new StringBuilder();
			XmlWriter myXmlTextWriter = XmlWriter.Create(mySB, XmlSettingHelper.GetSettings());

			myXmlTextWriter.WriteStartElement("RapidResponseTypeList");
			foreach(RapidResponseType myReason in this)
			{
				// Each type's XML string is inserted raw inside the RapidResponseTypeList element.
				myXmlTextWriter.WriteRaw(myReason.GetSerialization());
			}
			
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();
			return mySB.ToString();
		}
		#endregion
	}
}
