using System.IO;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
	/// <summary>
	/// Summary description for ApplicationInstalls.
	/// </summary>
	public class ApplicationInstalls : System.Collections.Generic.List<ApplicationInstall>
	{
		/// <summary>
		/// Wraps each install's own fragment in one &lt;ApplicationInstalls&gt; root without an XML
		/// declaration. WriteRaw inserts the fragments as they are, unescaped.
		/// </summary>
		public string GetSerialization()
		{
			System.Text.StringBuilder serializedInstalls = new System.Text.StringBuilder();
			XmlWriterSettings settings = new XmlWriterSettings();
			settings.Indent = true;
			settings.OmitXmlDeclaration = true;

			XmlWriter xWriter = XmlWriter.Create(serializedInstalls, settings);
			xWriter.WriteStartElement("ApplicationInstalls");
			foreach(ApplicationInstall install in this)
			{
				xWriter.WriteRaw(install.GetSerialization());
			}
			xWriter.WriteEndElement();
			xWriter.Flush();
			xWriter.Close();

			return serializedInstalls.ToString();
		}

		/// <summary>
		/// Null or empty input leaves the list as is. Items are appended to any already present,
		/// and every child of the root is read as one install.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			if(string.IsNullOrEmpty(sXML))
			{
				// Not doing this earilier allows deserialization from an empty oa.xml
				return;
			}

			XmlDocument xdocInstalls = new XmlDocument();
			// No resolver, so external DTDs and entities are not fetched while parsing.
			xdocInstalls.XmlResolver = null;
			xdocInstalls.LoadXml(sXML);
			foreach(XmlNode nodeInstall in xdocInstalls.DocumentElement.ChildNodes)
			{
				/* 
				 * <?xml version="1.0" encoding="utf-8" ?> 
				 * <ApplicationInstalls>
				 *	<ApplicationInstall>
				 *	 <ID>1</ID> 
				 *	 <FileName>test</FileName> 
				 *	 <FileSize>43950</FileSize> 
				 *	 <TotalChunks>44</TotalChunks> 
				 *	 <InstallForUsers>1</InstallForUsers> 
				 *	 <Description>abc</Description> 
				 *	</ApplicationInstall>
				 *	<ApplicationInstall>
				 *	 <ID>2</ID> 
				 *	 <FileName>test</FileName> 
				 *	 <FileSize>43950</FileSize> 
				 *	 <TotalChunks>44</TotalChunks> 
				 *	 <InstallForUsers>0</InstallForUsers> 
				 *	 <Description>xyz</Description> 
				 *	</ApplicationInstall>
				 * </ApplicationInstalls>
				*/				

				ApplicationInstall install = new ApplicationInstall();
				install.LoadSerialization(nodeInstall);			
				this.Add(install);		
			}			
		}
	}
}
