/*
 * A typed ArrayList of ImportFile objects that sits at the root of the hierarchy. It writes an
 * EDIImportFiles element with one EDIImportFile per item, and its loader rebuilds the whole tree
 * of files, fields, questions and answers from such XML.
 */
using System.IO;
using System.Collections;
using System.Xml;

namespace WeltaRia.XMLCustomImport
{
	/// <summary>
	/// Summary description for ImportFileList.
	/// </summary>
	public class ImportFileList : ArrayList
	{
        public ImportFile this[int indexin]
		{
			get { return (ImportFile)base[indexin]; }
			set { base[indexin] = value; }
		}

        public void GetSerialization(ref XmlTextWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("EDIImportFiles");
            for (int i = 0; i < this.Count; i++)
            {
                this[i].GetSerialization(ref myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

		/// <summary>
		/// This uses the same writer setup as ImportFile.GetSerialization(): indented UTF-8 with no
		/// declaration, decoded from the MemoryStream bytes after Close.
		/// </summary>
		public string GetSerialization()
		{
			XmlTextWriter myXmlTextWriter = null;
			byte[] arrByte = null;

			MemoryStream arrMemStream = new MemoryStream();

			myXmlTextWriter = new XmlTextWriter(arrMemStream, null);
            myXmlTextWriter.Formatting = Formatting.Indented;

			this.GetSerialization(ref myXmlTextWriter);

			myXmlTextWriter.Flush();
			myXmlTextWriter.Close();

			arrByte = arrMemStream.ToArray();

            return System.Text.Encoding.UTF8.GetString(arrByte);
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(sXML);

			XmlElement myNode = myDoc.DocumentElement;

			this.Clear();

			foreach(XmlNode node in myNode.ChildNodes)
			{
                // Comment children of the root are skipped. Every other child node, whatever its
                // name, is loaded as an ImportFile.
                if (node.GetType()!=typeof(XmlComment))
                {
                    ImportFile imp = new ImportFile();
                    imp.LoadSerialization(node);
                    this.Add(imp);
                }
			}
		}
	}
}
