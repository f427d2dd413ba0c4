/*
 * Carries the versioning data sent by the server and turns it into XML and back. GetSerialization
 * writes a root element with a version attribute, and only fields that hold values appear under
 * it. LoadSerialization reads the known child elements and keeps unknown ones in ConversionData,
 * which GetSerialization writes back unchanged. The mapping is stored as records of key and value
 * elements by VersionInitializationShared. ApplicationVersioning.InitializeServerVersioning takes
 * the loaded object.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib.Versioning
{
	#region VersioningInizializationOutput class

	// Versioning information sent by the server. The mapping holds, per versioning
	// name, the version that is used instead of the hardcoded one.
	public class VersioningInitializationOutput : IVersionConvertable
	{
		/// <summary>
		/// Root element name; SerializationVersion is written as its version attribute.
		/// </summary>
		public const string SerializationName = "VersioningInitializationOutput";
		public const int SerializationVersion = 1;

		/// <summary>
		/// Starts disabled with an empty mapping, so fields missing from loaded XML keep these
		/// values.
		/// </summary>
		public VersioningInitializationOutput()
		{
			VersioningEnabled = false;
			ServerVersionMapping = new Dictionary<string, int>();
		}

		public bool VersioningEnabled { get; set; }
		public string ServerVersion { get; set; }
		public string ServerCustomVersion { get; set; }
		public Dictionary<string, int> ServerVersionMapping { get; set; }

		#region Serialization methods

		#region GetSerialization

		/// <summary>
		/// No XML declaration is written, so the fragment can be placed inside other XML.
		/// </summary>
		public string GetSerialization()
		{
			XmlWriterSettings xmlSettings = new XmlWriterSettings();
			xmlSettings.Indent = true;
			xmlSettings.OmitXmlDeclaration = true;
			xmlSettings.ConformanceLevel = ConformanceLevel.Auto;
			StringBuilder sb = new StringBuilder();
			using (XmlWriter xmlWriter = XmlWriter.Create(sb, xmlSettings))
			{
				xmlWriter.WriteStartElement(SerializationName);
				xmlWriter.WriteAttributeString(ApplicationVersioning.VersionAttributeName, SerializationVersion.ToString());

				// False is not written, so a reader gets false from the constructor default.
				if (VersioningEnabled)
				{
					xmlWriter.WriteStartElement("VersioningEnabled");
					xmlWriter.WriteString(VersioningEnabled.ToString());
					xmlWriter.WriteEndElement();
				}

				if (!String.IsNullOrEmpty(ServerVersion))
				{
					xmlWriter.WriteStartElement("ServerVersion");
					xmlWriter.WriteString(ServerVersion);
					xmlWriter.WriteEndElement();
				}

				if (!String.IsNullOrEmpty(ServerCustomVersion))
				{
					xmlWriter.WriteStartElement("ServerCustomVersion");
					xmlWriter.WriteString(ServerCustomVersion);
					xmlWriter.WriteEndElement();
				}

				if (ServerVersionMapping != null && ServerVersionMapping.Count > 0)
				{
					xmlWriter.WriteStartElement("ServerMapping");
					VersionInitializationShared.GetSerialization(xmlWriter, this.ServerVersionMapping);
					xmlWriter.WriteEndElement();
				}

				// Unknown elements saved during load are written back verbatim.
				if (!String.IsNullOrEmpty(ConversionData))
					xmlWriter.WriteRaw(ConversionData);

				xmlWriter.WriteEndElement();
			}

			return sb.ToString();
		}

		#endregion GetSerialization

		#region LoadSerialization

		public void LoadSerialization(string xml)
		{
			// Empty input only clears ConversionData and keeps the other properties.
			if (String.IsNullOrEmpty(xml))
			{
				ConversionData = String.Empty;
				return;
			}

			XmlDocument xmlDoc = new XmlDocument();
			// With no resolver, external resources referenced by the XML are not loaded.
			xmlDoc.XmlResolver = null;
			xmlDoc.LoadXml(xml);

			LoadSerialization(xmlDoc.DocumentElement);
		}

		public void LoadSerialization(XmlNode rootNode)
		{
			// Cleared before parsing so unknown elements from an earlier load do not pile up.
			ConversionData = String.Empty;  // just in case

			if (rootNode == null)
				return;

			foreach (XmlNode node in rootNode.ChildNodes)
			{
				// Only elements count; text and comment nodes are ignored.
				if (node.NodeType == XmlNodeType.Element)
				{
					switch (node.Name)
					{
						case "VersioningEnabled":
							bool enabled;
							// An unparseable value leaves VersioningEnabled as it was.
							if (bool.TryParse(node.InnerText, out enabled))
								VersioningEnabled = enabled;
							break;
						case "ServerVersion":
							ServerVersion = node.InnerText;
							break;
						case "ServerCustomVersion":
							ServerCustomVersion = node.InnerText;
							break;
						case "ServerMapping":
							// A new dictionary is needed because the shared loader uses Add, which
							// throws on a key already present.
							ServerVersionMapping = new Dictionary<string, int>();
							VersionInitializationShared.LoadSerialization(node, this.ServerVersionMapping);
							break;
						default:
							// Concatenated OuterXml of every unrecognized element, in document
							// order.
							ConversionData += node.OuterXml;
							break;
					}
				}
			}
		}

		#endregion LoadSerialization
		#endregion Serialization methods

		#region IVersionConvertable methods

		public string VersioningName
		{
			get { return SerializationName; }
		}

		public int VersioningNumber
		{
			get { return SerializationVersion; }
		}

		public string ConversionData { get; private set; }

		public string GetVersionedSerialization()
		{
			// The override is null while versioning is off.
			return GetVersionedSerialization(ApplicationVersioning.CheckForVersionOverride(VersioningName));
		}

		/// <summary>
		/// The conversion hooks are empty, so the result equals GetSerialization.
		/// </summary>
		public string GetVersionedSerialization(int? targetVersion)
		{
			ConvertToPreviousVersion(targetVersion);
			string xml = GetSerialization();
			RevertFromPreviousConversion(targetVersion);
			return xml;
		}

		public void ConvertToPreviousVersion(int? previousVersion)
		{ }

		public void RevertFromPreviousConversion(int? previousVersion)
		{}

		#endregion IVersionConvertable methods
	}

	#endregion VersioningInizializationOutput class	

	internal static class VersionInitializationShared
	{
		public static void GetSerialization(XmlWriter xmlWriter, Dictionary<string, int> versionMapping)
		{
			// A null or empty mapping writes nothing, not even the records element.
			if (versionMapping != null && versionMapping.Count > 0)
			{
				xmlWriter.WriteStartElement("records");
				foreach (KeyValuePair<string, int> entry in versionMapping)
				{
					xmlWriter.WriteStartElement("record");
					xmlWriter.WriteStartElement("key");
					xmlWriter.WriteString(entry.Key);
					xmlWriter.WriteEndElement(); // key
					xmlWriter.WriteStartElement("value");
					xmlWriter.WriteString(entry.Value.ToString());
					xmlWriter.WriteEndElement(); // value
					xmlWriter.WriteEndElement(); // record
				}

				xmlWriter.WriteEndElement(); // records

			}
		}

		/// <summary>
		/// Reads records under the given node; a record needs a non-empty key and an integer value,
		/// otherwise it is skipped. A repeated key throws from Add out of LoadSerialization.
		/// </summary>
		public static void LoadSerialization(XmlNode rootNode, Dictionary<string, int> versionMapping)
		{
			if (rootNode == null || versionMapping == null)
				return;

			foreach (XmlNode node in rootNode.ChildNodes)
			{
				if (node.NodeType == XmlNodeType.Element && node.Name == "records")
				{
					foreach (XmlNode subNode in node.ChildNodes)
					{
						string key = null;
						int? value = null;

						XmlNode sibling = subNode.SelectSingleNode("key");
						if (sibling != null)
							key = sibling.InnerText;
						sibling = subNode.SelectSingleNode("value");
						int parsed;
						if (sibling != null && int.TryParse(sibling.InnerText, out parsed))
							value = parsed;

						if (!String.IsNullOrEmpty(key) && value != null)
							versionMapping.Add(key, value.Value); // it was already cleared, if necessary
					}
				}
			}
		}
	}
}
