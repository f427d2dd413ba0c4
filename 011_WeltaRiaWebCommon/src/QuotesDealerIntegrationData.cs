/*
 * Holds one quote's dealer integration state and turns it into a "quote" XML element with one
 * lowercase child per field, and back. The static pair wraps several such elements in a "quotes"
 * root and splits them again by parsing each child's OuterXml through the instance loader. Writing
 * uses the invariant culture; reading uses it too unless a CultureInfo attribute overrides it.
 */
using System;
using System.Xml;
using System.Text;
using System.Collections;
using System.Globalization;

namespace WeltaRia.WebCommon
{
	public class QuotesDealerIntegrationData
	{
		public Guid QuoteID;
		public string QuoteNumber;
		public string QuoteName;
		public string ProjectName;
		public string PONumber;
		public int Status;
		public Boolean IntegrationStatus;
		public DateTime IntegrationDate;

		public QuotesDealerIntegrationData()
		{
			QuoteID = Guid.Empty;
			QuoteNumber = "";
			QuoteName = "";
			ProjectName = "";
			PONumber = "";
			Status = 0;
			IntegrationStatus = false;
			IntegrationDate = DateTime.MinValue;
		}

		public string GetSerialization()
		{
			// return an XML representation of this object.
			StringBuilder sbReturnValue = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(sbReturnValue, settings);

			writer.WriteStartElement("quote");

			IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;
			writer.WriteStartElement("quoteid");
			writer.WriteString(QuoteID.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("quotenumber");
			writer.WriteString(QuoteNumber);
			writer.WriteEndElement();

			writer.WriteStartElement("projectname");
			writer.WriteString(ProjectName);
			writer.WriteEndElement();

			writer.WriteStartElement("quotename");
			writer.WriteString(QuoteName);
			writer.WriteEndElement();

			writer.WriteStartElement("ponumber");
			writer.WriteString(PONumber);
			writer.WriteEndElement();

			writer.WriteStartElement("status");
			writer.WriteString(Status.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("integrationstatus");
			writer.WriteString(IntegrationStatus.ToString());
			writer.WriteEndElement();

			writer.WriteStartElement("integrationdate");
			// The invariant culture gives a fixed pattern, such as "01/01/0001 00:00:00" for
			// MinValue, which LoadSerialization parses back with the same culture to the second.
			writer.WriteString(IntegrationDate.ToString(culture));
			writer.WriteEndElement();

			writer.WriteEndElement();

			writer.Flush();
			writer.Close();

			return sbReturnValue.ToString();
		}

		public static string GetSerialization(ArrayList alData)
		{
			StringBuilder sbReturnValue = new StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;
			XmlWriter writer = XmlWriter.Create(sbReturnValue, settings);

			writer.WriteStartElement("quotes");
			// Each entry is cast to QuotesDealerIntegrationData, so an item of any other type
			// throws InvalidCastException.
			foreach (QuotesDealerIntegrationData oQuote in alData)
			{
				writer.WriteRaw(oQuote.GetSerialization());
			}
			writer.WriteEndElement();

			writer.Flush();
			writer.Close();
			return sbReturnValue.ToString();
		}

		public static ArrayList LoadSerializationArray(string sXML)
		{
			ArrayList oArrayList = new ArrayList();
			XmlDocument objDocument = new XmlDocument();
			objDocument.LoadXml(sXML);

			XmlNode objNode = objDocument.DocumentElement;
			// Each child node, in document order, is written out and parsed as its own document,
			// so every child must be a complete quote element.
			foreach (XmlNode objChild in objNode)
			{
				QuotesDealerIntegrationData oQuote = new QuotesDealerIntegrationData();
				oQuote.LoadSerialization(objChild.OuterXml);
				oArrayList.Add(oQuote);
			}

			return oArrayList;
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument objDocument = new XmlDocument();
			objDocument.LoadXml(sXML);

			XmlNode objRootNode = objDocument.DocumentElement;

			IFormatProvider culture = System.Globalization.CultureInfo.InvariantCulture;
			// The culture override is looked for on the attributes of the root's first child, not
			// on the root itself.
			XmlNode objMainNode = objRootNode.FirstChild;
			// Any failure here, such as an unknown culture name or a first child that is not an
			// element, is swallowed and the invariant culture stays in effect.
			try
			{
				for (int i = 0; i < objMainNode.Attributes.Count; i++)
				{
					if (objMainNode.Attributes[i].Name == "CultureInfo")
					{
						// The second argument lets user overrides of the named culture apply when
						// parsing.
						culture = new System.Globalization.CultureInfo(objMainNode.Attributes[i].Value, true);
					}
				}
			}
			catch (Exception)
			{
				// continue
			}

			// Every one of these elements must exist; a missing one makes SelectSingleNode return
			// null and the InnerText access throws.
			this.QuoteID = new Guid(objRootNode.SelectSingleNode("quoteid").InnerText);
			this.QuoteNumber = objRootNode.SelectSingleNode("quotenumber").InnerText;
			this.ProjectName = objRootNode.SelectSingleNode("projectname").InnerText;
			this.QuoteName = objRootNode.SelectSingleNode("quotename").InnerText;
			this.PONumber = objRootNode.SelectSingleNode("ponumber").InnerText;
			this.Status = Int32.Parse(objRootNode.SelectSingleNode("status").InnerText);
			// Boolean.Parse accepts the "True" or "False" that GetSerialization writes, ignoring
			// case.
			this.IntegrationStatus = Boolean.Parse(objRootNode.SelectSingleNode("integrationstatus").InnerText);
			this.IntegrationDate = DateTime.Parse(objRootNode.SelectSingleNode("integrationdate").InnerText, culture);
		}
	}
}
