/*
 * Holds quote summaries and can search them or convert them to XML. Binary handling is inherited
 * from the base list, which uses the version and item type given here.
 */
using ZALDETIA.CommonLibrary;

using System;
using System.IO;
using System.Text;
using System.Xml;
using System.Globalization;

using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.WebCommon;

namespace ZALDETIA.IDataAccess
{
    public class QuoteLimitedInfoList : WELLERIABinarySerializationList<QuoteLimitedInfo>
    {
        const short m_iBinarySerializeVersion = 1;

		/// <summary>
		/// Returns the item in this list whose QuoteID matches, or returns null. When the match
		/// lies anywhere below an item, the top-level item that contains it is returned, not the
		/// descendant. For example, with list [A] where A has child B, GetQuote(B's ID) returns A.
		/// </summary>
		public QuoteLimitedInfo GetQuote(Guid QuoteID)
		{
			QuoteLimitedInfo q = null;
			foreach (QuoteLimitedInfo cur in this)
			{
				if (cur.QuoteID == QuoteID)
				{
					q = cur;
					break;
				}
				else
				{
					q = cur.Children.GetQuote(QuoteID);
					if (q != null)
					{
						q = cur;
						break;
					}
				}
			}
			return q;
		}

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			writer.WriteStartElement("QuoteLimitedInfoList");
			
			foreach (QuoteLimitedInfo item in this)
			{
                // Each item's XML is inserted raw, so the root holds one QuoteLimitedInfo element
                // per item.
                writer.WriteRaw(item.GetSerialization());
			}

			writer.WriteEndElement();
			writer.Flush();
			writer.Close();
			
			return sb.ToString();
        }

		public void LoadSerialization(string sXML)
		{
			CultureInfo SYSTEM_LANGUAGE = CultureInfo.InvariantCulture;

			XmlDocument doc = new XmlDocument();
			doc.LoadXml(sXML);

			// Every child node of the root becomes a new item appended to this list, and existing
			// items are kept.
			foreach (XmlNode node in doc.DocumentElement.ChildNodes)
			{
				QuoteLimitedInfo qli = new QuoteLimitedInfo();
				qli.LoadSerialization(node);
                this.Add(qli);
			}
		}

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(QuoteLimitedInfo); }
        }
    }
}
