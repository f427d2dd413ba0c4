/*
 * Describes a reason code: code and description, a validity date range, flags for which
 * transactions may use it, a discount, a GL code, several required-input flags, and active and
 * deleted states. It offers three forms: a display string from ToString, an XML element named
 * ReasonCode with one child per property, and a versioned binary form through the serialization
 * base class. The XML and binary forms use different field orders, so each writer must stay
 * matched to its own reader rather than to the other format.
 */
using System;
using System.Text;
using System.IO;
using System.Xml;
using System.Xml.Serialization;
using WeltaRia.WebCommon;
namespace ZALDETIA.CommonLibrary
{
    public class ReasonCode : WELLERIABinarySerialization
    {
		/// <summary>
		/// Written first in the binary form; LoadBinarySerialization rejects data carrying any
		/// other value.
		/// </summary>
		private const short m_iBinarySerializationVersion = 1;

		private int m_iID;
		private string m_sCode;
		private string m_sDescription;
        private System.DateTime m_dtStartDate;
        private System.DateTime m_dtEndDate;
		private bool m_AllowOnCreditMemo;
		private bool m_AllowOnReturns;
		private bool m_AllowOnOrderEntry;
		private bool m_AllowOnService;
		private double m_dDiscountPct;
		private string m_sDiscountType;
		private bool m_MfgDateRequired;
		private bool m_ReferenceRequired;
		private string m_sGLCode;
		private bool m_CommentRequired;
		private bool m_bIsActive;
		private bool m_bDeleted;

		public int ID
		{
			get{return m_iID ;}
			set{m_iID = value;}
		}
		public string Code
		{
			get{return m_sCode ;}
			set{m_sCode = value;}
		}
		public string Description
		{
			get{return m_sDescription ;}
			set{m_sDescription = value;}
		}
        public System.DateTime StartDate
		{
			get{return m_dtStartDate ;}
			set{m_dtStartDate = value;}
		}
        public System.DateTime EndDate
		{
			get{return m_dtEndDate ;}
			set{m_dtEndDate = value;}
		}
		public bool AllowOnCreditMemo
		{
			get{return m_AllowOnCreditMemo ;}
			set{m_AllowOnCreditMemo = value;}
		}
		public bool AllowOnReturns
		{
			get{return m_AllowOnReturns ;}
			set{m_AllowOnReturns = value;}
		}
		public bool AllowOnOrderEntry
		{
			get{return m_AllowOnOrderEntry ;}
			set{m_AllowOnOrderEntry = value;}
		}
		public bool AllowOnService
		{
			get{return m_AllowOnService ;}
			set{m_AllowOnService = value;}
		}
		public double DiscountPct
		{
			get{return m_dDiscountPct ;}
			set{m_dDiscountPct = value;}
		}
		public string DiscountType
		{
			get{return m_sDiscountType ;}
			set{m_sDiscountType = value;}
		}
		public bool MfgDateRequired
		{
			get{return m_MfgDateRequired ;}
			set{m_MfgDateRequired = value;}
		}
		public bool ReferenceRequired
		{
			get{return m_ReferenceRequired ;}
			set{m_ReferenceRequired = value;}
		}
		public string GLCode
		{
			get{return m_sGLCode ;}
			set{m_sGLCode = value;}
		}
		public bool CommentRequired
		{
			get{return m_CommentRequired ;}
			set{m_CommentRequired = value;}
		}
		public bool IsActive
		{
			get {return m_bIsActive;}
			set {m_bIsActive = value;}
		}
		public bool Deleted
		{
			get {return m_bDeleted;}
			set {m_bDeleted = value;}
		}

		public string DisplayName
		{
			get	{return this.ToString(); }
		}

		/// <summary>
		/// Produces a field-by-field copy with shared string references; any field added to the
		/// class must also be copied here or the clone will carry its default value.
		/// </summary>
		public ReasonCode Clone()
		{
			ReasonCode rc = new ReasonCode();
			rc.ID = this.ID;
			rc.Code = this.Code;
			rc.Description = this.Description;
			rc.StartDate = this.StartDate;
			rc.EndDate = this.EndDate;
			rc.AllowOnCreditMemo = this.AllowOnCreditMemo;
			rc.AllowOnReturns = this.AllowOnReturns;
			rc.AllowOnOrderEntry = this.AllowOnOrderEntry;
			rc.AllowOnService = this.AllowOnService;
			rc.DiscountPct = this.DiscountPct;
			rc.DiscountType = this.DiscountType;
			rc.MfgDateRequired = this.MfgDateRequired;
			rc.ReferenceRequired = this.ReferenceRequired;
			rc.GLCode = this.GLCode;
			rc.CommentRequired = this.CommentRequired;
			rc.IsActive = this.IsActive;
			rc.Deleted = this.Deleted;
			return rc;
		}

		public override String ToString()
		{
			// Builds the text from the code, then appends the trimmed description if non-empty,
			// the discount with a percent sign if non-zero, and a deleted marker. Example: Code
			// RET, Description " Damaged ", DiscountPct 10, Deleted true gives "RET - Damaged -
			// 10% (deleted)"; the discount uses the current culture's number format.
			string name = this.m_sCode;
			if(this.m_sDescription != null && this.m_sDescription.Length > 0)
				name += " - " + this.m_sDescription.Trim();
			if(this.m_dDiscountPct != 0)
				name += " - " + this.m_dDiscountPct.ToString() + "%";
			if (this.m_bDeleted)
				name += " (deleted)";
			return name;
		}

		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter xw = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());	

			xw.WriteStartElement("ReasonCode");
		
			xw.WriteStartElement("ID");
			xw.WriteString(this.ID.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("Code");
			// Code, Description, DiscountType and GLCode are all written through ToString, so each
			// must be non-null before serializing.
			xw.WriteString(this.Code.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("Description");
			xw.WriteString(this.Description.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("StartDate");
			// Dates are written as yyyy-MM-dd with the invariant culture, dropping the time of
			// day, so a loaded date always has a midnight time.
			xw.WriteString(this.StartDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)); 
			xw.WriteEndElement();

			xw.WriteStartElement("EndDate");
			xw.WriteString(this.EndDate.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture)); 
			xw.WriteEndElement();	

			xw.WriteStartElement("AllowOnCreditMemo");
			xw.WriteString(this.AllowOnCreditMemo.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("AllowOnReturns");
			xw.WriteString(this.AllowOnReturns.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("AllowOnOrderEntry");
			xw.WriteString(this.AllowOnOrderEntry.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("AllowOnService");
			xw.WriteString(this.AllowOnService.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("DiscountPct");
			// The percentage is written with the invariant culture, for example 12.5 as "12.5".
			xw.WriteString(this.DiscountPct.ToString(System.Globalization.CultureInfo.InvariantCulture)); 
			xw.WriteEndElement();

			xw.WriteStartElement("DiscountType");
			xw.WriteString(this.DiscountType.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("MfgDateRequired");
			xw.WriteString(this.MfgDateRequired.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("ReferenceRequired");
			xw.WriteString(this.ReferenceRequired.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("GLCode");
			xw.WriteString(this.GLCode.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("CommentRequired");
			xw.WriteString(this.CommentRequired.ToString()); 
			xw.WriteEndElement();	

			xw.WriteStartElement("IsActive");
			xw.WriteString(this.IsActive.ToString()); 
			xw.WriteEndElement();

			xw.WriteStartElement("Deleted");
			xw.WriteString(this.Deleted.ToString()); 
			xw.WriteEndElement();

			xw.WriteEndElement();
			xw.Flush();
			xw.Close();
			return sb.ToString();
		}

		public void LoadSerialization(string serialization)
		{
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(serialization);
			this.LoadSerialization(doc.DocumentElement);
		}

		public void LoadSerialization(XmlNode node)
		{
			// An optional CultureInfo child selects the culture used for the two dates and
			// DiscountPct; GetSerialization never writes one, so its own output is read with the
			// invariant culture.
			System.IFormatProvider ci = System.Globalization.CultureInfo.InvariantCulture;
			XmlNode tmp = node.SelectSingleNode("CultureInfo");
			if (tmp != null)
			{
				ci = new System.Globalization.CultureInfo(tmp.InnerText, true);
			}

			// Every element except CultureInfo and IsActive is read without a null check, so a
			// missing one throws NullReferenceException.
			tmp = node.SelectSingleNode("ID");
			this.m_iID = int.Parse(tmp.InnerText);

			tmp = node.SelectSingleNode("Code");
			this.m_sCode = tmp.InnerText;

			tmp = node.SelectSingleNode("Description");
			this.m_sDescription = tmp.InnerText;

			tmp = node.SelectSingleNode("StartDate");
			// ParseExact needs a four-digit year, two-digit month and two-digit day joined by
			// hyphens; any other shape throws FormatException.
			this.m_dtStartDate = System.DateTime.ParseExact(tmp.InnerText, "yyyy-MM-dd", ci);

			tmp = node.SelectSingleNode("EndDate");
			this.m_dtEndDate = System.DateTime.ParseExact(tmp.InnerText, "yyyy-MM-dd", ci);

			tmp = node.SelectSingleNode("AllowOnCreditMemo");
			// Convert.ToBoolean throws FormatException for text other than True or False in any
			// letter case.
			this.m_AllowOnCreditMemo = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("AllowOnReturns");
			this.m_AllowOnReturns = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("AllowOnOrderEntry");
			this.m_AllowOnOrderEntry = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("AllowOnService");
			this.m_AllowOnService = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("DiscountPct");
			// Parsed with the same culture, so with no CultureInfo element "12.5" reads back as
			// 12.5.
			this.m_dDiscountPct = double.Parse(tmp.InnerText, ci);

			tmp = node.SelectSingleNode("DiscountType");
			this.m_sDiscountType = tmp.InnerText;

			tmp = node.SelectSingleNode("MfgDateRequired");
			this.m_MfgDateRequired = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("ReferenceRequired");
			this.m_ReferenceRequired = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("GLCode");
			this.m_sGLCode = tmp.InnerText;

			tmp = node.SelectSingleNode("CommentRequired");
			int iCommentRequired;
			// CommentRequired accepts a number or boolean text: "1" parses as an int and becomes
			// true, "0" becomes false, and "True" fails the int parse and goes through
			// Convert.ToBoolean.
			if (int.TryParse(tmp.InnerText, out iCommentRequired))
				this.m_CommentRequired = System.Convert.ToBoolean(iCommentRequired);
			else
				this.m_CommentRequired = System.Convert.ToBoolean(tmp.InnerText);

			tmp = node.SelectSingleNode("IsActive");
			// A missing IsActive element leaves the current value; present but unparseable text
			// sets it to false, because TryParse writes false on failure.
			if(tmp != null)
				bool.TryParse(tmp.InnerText, out this.m_bIsActive);

			tmp = node.SelectSingleNode("Deleted");
			// Deleted also goes through TryParse, so unreadable text becomes false rather than
			// throwing.
			bool.TryParse(tmp.InnerText, out this.m_bDeleted);
		}

		protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			// Field order here must mirror LoadBinarySerialization exactly; AllowOnOrderEntry and
			// AllowOnService come before AllowOnReturns, unlike the XML order.
			writer.WriteOptimized(m_iBinarySerializationVersion);

			// ID uses the optimized integer encoding, so the loader must read it with
			// ReadOptimizedInt32.
			writer.WriteOptimized(this.ID);
				writer.Write(this.Code);
				writer.Write(this.Description);
				writer.Write(this.StartDate);
				writer.Write(this.EndDate);
				writer.Write(this.AllowOnCreditMemo);
				writer.Write(this.AllowOnOrderEntry);
				writer.Write(this.AllowOnService);
				writer.Write(this.AllowOnReturns);
				writer.Write(this.DiscountPct);
				writer.Write(this.DiscountType);
				writer.Write(this.MfgDateRequired);
				writer.Write(this.ReferenceRequired);
				writer.Write(this.GLCode);
				writer.Write(this.CommentRequired);
				writer.Write(this.IsActive);
				writer.Write(this.Deleted);

			return SerializationWriter.ReturnData(writer,CalledFromParent);
		}

		protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			short iVersion = reader.ReadOptimizedInt16();
			if (iVersion != m_iBinarySerializationVersion)
			{
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			}

			this.ID = reader.ReadOptimizedInt32();
			this.Code = reader.ReadString();
			this.Description = reader.ReadString();
			this.StartDate = reader.ReadDateTime();
			this.EndDate = reader.ReadDateTime();
			this.AllowOnCreditMemo = reader.ReadBoolean();
			this.AllowOnOrderEntry = reader.ReadBoolean();
			this.AllowOnService = reader.ReadBoolean();
			this.AllowOnReturns = reader.ReadBoolean();
			this.DiscountPct = reader.ReadDouble();
			this.DiscountType = reader.ReadString();
			this.MfgDateRequired = reader.ReadBoolean();
			this.ReferenceRequired = reader.ReadBoolean();
			this.GLCode = reader.ReadString();
			this.CommentRequired = reader.ReadBoolean();
			this.IsActive = reader.ReadBoolean();
			this.Deleted = reader.ReadBoolean();
			// The reader is closed only for a top-level load, when CalledFromParent is false.
			if (!CalledFromParent)
			{
				reader.Close();
			}
		}

    }
}
