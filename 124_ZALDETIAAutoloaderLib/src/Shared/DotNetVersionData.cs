/*
 * Describes a .NET Framework version by an install location, a target version string and a list of
 * integer release keys, and converts it to and from XML rooted at DotNetVersionData.
 * GetSerialization produces the fragment that DotNetVersionDataList inserts raw.
 * LoadSerialization(XmlNode) is the entry point that the list calls for each child element, and
 * the string overload parses text and forwards its root element there.
 */
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Shared
{
	public class DotNetVersionData
	{	
        /// <summary>
        /// InstallLocation starts as a relative Framework folder path and ReleaseKeys as an empty
        /// list. A freshly built object loaded from XML without those nodes keeps these defaults.
        /// </summary>
        public DotNetVersionData()
		{
			InstallLocation = @"\Microsoft.NET\Framework\";
			ReleaseKeys = new List<int>();
		}

        public string InstallLocation
		{
			get;
			set;
		}

        public string TargetVersion
        {
            get;
            set;
        }

        public List<int> ReleaseKeys
        {
            get;
            set;
        }

		/// <summary>
		/// Writes only parts that have content. A null or empty InstallLocation or TargetVersion,
		/// or a null or empty key list, produces no element at all. Keys are written with the
		/// invariant culture, matching how they are parsed back.
		/// </summary>
		public string GetSerialization()
		{
			StringBuilder sb = new StringBuilder();
			var settings = new System.Xml.XmlWriterSettings { Indent = true, OmitXmlDeclaration = true };
			XmlWriter writer = XmlWriter.Create(sb, settings);

			writer.WriteStartElement("DotNetVersionData");				
				
			if (!string.IsNullOrEmpty(InstallLocation))
			{
				writer.WriteStartElement("InstallLocation");
				writer.WriteString(InstallLocation);
				writer.WriteEndElement();				
			}

			if (!string.IsNullOrEmpty(TargetVersion))
			{
				writer.WriteStartElement("TargetVersion");
				writer.WriteString(TargetVersion);
				writer.WriteEndElement();
			}

			if (ReleaseKeys != null && ReleaseKeys.Count > 0)
			{
				writer.WriteStartElement("ReleaseKeys");
				foreach (int key in ReleaseKeys)
				{
					writer.WriteStartElement("ReleaseKey");
					writer.WriteString(key.ToString(CultureInfo.InvariantCulture));	
					writer.WriteEndElement();
				}
				writer.WriteEndElement();
			}
			
			writer.WriteEndElement();
			// Flushing and closing before reading the builder makes sure buffered output and the
			// closing tags have reached it.
			writer.Flush();
			writer.Close();

			return sb.ToString();
		}

		public void LoadSerialization(string sXml)
		{
			XmlDocument xmlDoc = new XmlDocument();
			xmlDoc.LoadXml(sXml);
			LoadSerialization(xmlDoc.DocumentElement);
		}

		/// <summary>
		/// Each value is replaced only when its child node is present. Release keys are appended to
		/// the existing list, so loading into an object that already has keys adds to them. Every
		/// child of ReleaseKeys, whatever its name, must hold integer text or int.Parse throws.
		/// </summary>
		public void LoadSerialization(XmlNode node)
		{			
			XmlNode xmlNode = node.SelectSingleNode("InstallLocation");
			if (xmlNode != null)
			{
				InstallLocation = xmlNode.InnerText;
			}

			xmlNode = node.SelectSingleNode("TargetVersion");
			if (xmlNode != null)
			{
				TargetVersion = xmlNode.InnerText;
			}

			xmlNode = node.SelectSingleNode("ReleaseKeys");
			if (xmlNode != null)
			{
                foreach (XmlNode childXmlNode in xmlNode.ChildNodes)
                {
                    ReleaseKeys.Add(int.Parse(childXmlNode.InnerText, CultureInfo.InvariantCulture));
                }
			}			
		}
	}
}
