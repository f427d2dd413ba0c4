/*
 * Keeps a bindable list of external tools, each holding a name and a path, and saves it to or
 * loads it from XML. Each tool is written as an ExternalTool element with Name and Path
 * attributes, and the list wraps those elements in an ExternalTools element. Loading reads the
 * file, then its root element, then adds one tool for each child node.
 */
using System.Windows.Forms;
using System.ComponentModel;
using System.Xml;
using System.IO;

namespace WeltaRiaEditor
{
	public class ExternalTool
	{
		private string sName = "";
		private string sPath = "";
		public ExternalTool()
		{
			 
		}
		public ExternalTool(string sNewName) : this()
		{
			this.Name = sNewName;
		}
		public ExternalTool(string sNewName, string sNewPath) : this(sNewName)
		{
			this.Path = sNewPath;
		}
		public string Name
		{
			get
			{
				return sName;
			}
			set
			{
				sName = value;
			}
		}
		public string Path
		{
			get
			{
				return sPath;
			}
			set
			{
				sPath = value;
			}
		}

		/// <summary>
		/// Nodes with any other name are ignored, and so are attributes other than Name and Path,
		/// so those values stay as they were.
		/// </summary>
		public void LoadFromXML(XmlNode SourceNode)
		{
			if(SourceNode.Name == "ExternalTool")
			{
				foreach(XmlAttribute a in SourceNode.Attributes)
				{
					switch(a.Name)
					{
						case "Name":
							this.Name = a.Value;
							break;
						case "Path":
							this.Path = a.Value;
							break;
					}
				}
			}
		}

		/// <summary>
		/// An empty value gets no attribute, and reloading then leaves the empty default. The
		/// element is created but not attached; the caller must append it.
		/// </summary>
		public XmlNode GenerateXMLNode(XmlDocument SourceDocument)
		{
			XmlNode rValue = SourceDocument.CreateElement("ExternalTool");
			if(Name.Length > 0)
			{
				XmlAttribute xmlAttribute = SourceDocument.CreateAttribute("Name");
				xmlAttribute.Value = Name;
				rValue.Attributes.Append(xmlAttribute);
			}
			if(Path.Length > 0)
			{
				XmlAttribute xmlAttribute = SourceDocument.CreateAttribute("Path");
				xmlAttribute.Value = Path;
				rValue.Attributes.Append(xmlAttribute);
			}
			return rValue;
		}
	}
	public class ExternalToolList : BindingList<ExternalTool>
	{
		public ExternalToolList()
		{
		}
		/// <summary>
		/// If the file is missing, the list is left unchanged. Loaded tools are added after any
		/// tools already in the list.
		/// </summary>
		public void LoadFromXML(string URL)
		{
			if(File.Exists(URL))
			{
				XmlDocument xmlDocument = new XmlDocument();
				// A null resolver stops the load from fetching external DTDs or entities.
				xmlDocument.XmlResolver = null;
				xmlDocument.Load(URL);
				LoadFromXML(xmlDocument.DocumentElement);
			}
		}
		public void LoadFromXML(XmlNode SourceNode)
		{
			if(SourceNode.Name == "ExternalTools")
			{
				foreach(XmlNode n in SourceNode.ChildNodes)
				{
					ExternalTool newTool = new ExternalTool();
					newTool.LoadFromXML(n);
					this.Add(newTool);
				}
			}
		}
		public XmlNode GenerateXMLNode(XmlDocument SourceDocument)
		{
			XmlNode rValue = SourceDocument.CreateElement("ExternalTools");
			foreach(ExternalTool t in this)
			{
				XmlNode newNode = t.GenerateXMLNode(SourceDocument);
				rValue.AppendChild(newNode);
			}
			return rValue;
		}
	}
}
