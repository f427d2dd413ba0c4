/*
 * Returns a project ID as an XML element named by SerializationName and reads it back.
 * GetSerialization writes the ProjectID child only for non-negative values. The node overload of
 * LoadSerialization reads that child with TryParse, so absent or bad values never throw.
 */
using System.Xml;
using ZALDETIA.CommonLibrary;
using System.Globalization ;
using System.Text;

namespace ZALDETIA.RemoteDataAccess
{
    public class GetProjectIDOutputParams
    {
        public const string SerializationName = "GetProjectIDOutputParams";
        public const int SerializationVersion = 1;

        public int ProjectID { get; set; }

        public string GetSerialization()
        {
            XmlWriterSettings settings = XmlSettingHelper.GetSettings();
            StringBuilder serialization = new StringBuilder();

            using (XmlWriter output = XmlWriter.Create(serialization, settings))
            {
                CultureInfo culture = CultureInfo.InvariantCulture;

                output.WriteStartElement(SerializationName);

                // Only zero or positive IDs are written. For example, ProjectID -1 gives an empty
                // root element, and loading that into a new instance yields 0, the int default,
                // not -1.
                if (this.ProjectID  > -1 )
                {
                    output.WriteStartElement("ProjectID");
                    output.WriteString(this.ProjectID.ToString ());
                    output.WriteEndElement();
                }

                output.WriteEndElement();
            }
            return serialization.ToString();
        }

        public void LoadSerialization(string xml)
        {
            if (string.IsNullOrEmpty(xml)) return;

            XmlDocument document = new XmlDocument();
            document.LoadXml(xml);
            LoadSerialization(document.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            if (rootNode == null) return;

            CultureInfo culture = CultureInfo.InvariantCulture;

            int parsedInt;

            foreach (XmlNode node in rootNode.ChildNodes)
            {
                if (node.NodeType != XmlNodeType.Element) continue;

                switch (node.Name)
                {
                    case "ProjectID":
                        // A missing element or text that TryParse rejects leaves ProjectID at its
                        // prior value, with no error raised.
                        if (int.TryParse(node.InnerText , out parsedInt))
                            this.ProjectID = parsedInt;
                        break;
                }
            }
        }
    }
}
