/*
 * Packs a project name, an opportunity ID and a flag into an XML element named by
 * SerializationName and reads them back. Both string fields are optional in the XML, but the flag
 * is always written. The string overload of LoadSerialization parses the text and hands the root
 * element to the node overload.
 */
using System.Globalization;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.RemoteDataAccess
{
	public class GetProjectIDInputParams
	{
		public string ProjectName { get; set; }

		public string OpportunityID { get; set; }

		public bool UseOpportunityIDForProjects { get; set; }

		public const string SerializationName = "GetProjectIDInputParams";
		public const int SerializationVersion = 1;

		public string GetSerialization()
		{
			var settings = XmlSettingHelper.GetSettings();
			var serialization = new StringBuilder();

			using (XmlWriter output = XmlWriter.Create(serialization, settings))
			{
				var culture = CultureInfo.InvariantCulture;

				output.WriteStartElement(SerializationName);

				// A null or empty ProjectName is left out rather than written as an empty element,
				// so loading into a new instance keeps it null. OpportunityID below follows the
				// same rule.
				if (!string.IsNullOrEmpty(this.ProjectName ))
				{
					output.WriteStartElement("ProjectName");
					output.WriteString(this.ProjectName);
					output.WriteEndElement();
				}

				if (!string.IsNullOrEmpty(this.OpportunityID ))
				{
					output.WriteStartElement("OpportunityID");
					output.WriteString(this.OpportunityID );
					output.WriteEndElement();
				}

				// The flag is written even when false, so a reader always receives an explicit
				// value.
				output.WriteStartElement("UseOpportunityIDForProjects");
				output.WriteString(this.UseOpportunityIDForProjects.ToString());
				output.WriteEndElement();

				output.WriteEndElement();
			}

			return serialization.ToString();
		}

		public void LoadSerialization(string xml)
		{
			if (string.IsNullOrEmpty(xml)) return;

			var document = new XmlDocument();
			document.LoadXml(xml);
			this.LoadSerialization(document.DocumentElement);
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			if (rootNode == null) return;

			CultureInfo culture = CultureInfo.InvariantCulture;

			bool parsedBoolean;

			foreach (XmlNode node in rootNode.ChildNodes)
			{
				if (node.NodeType != XmlNodeType.Element) continue;

				switch (node.Name)
				{
					case "ProjectName":
						this.ProjectName = node.InnerText;
						break;

					case "OpportunityID":
						this.OpportunityID = node.InnerText;
						break;

					case "UseOpportunityIDForProjects":
						// bool.TryParse leaves the property unchanged on unreadable text instead
						// of throwing, so the remaining elements still load.
						if (bool.TryParse(node.InnerText, out parsedBoolean))
							this.UseOpportunityIDForProjects = parsedBoolean;
						break;
				}
			}
		}
	}
}
