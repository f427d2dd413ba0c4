/*
 * A typed ArrayList of Field objects that writes each one inside a Field element under a Fields
 * element, and rebuilds itself from a Fields block.
 */
using System;
using System.IO;
using System.Collections;
using System.Xml;

namespace WeltaRia.XMLCustomImport
{
	/// <summary>
	/// Summary description for FieldList.
	/// </summary>
	public class FieldList : ArrayList
	{
        public Field this[int indexin]
		{
			get { return (Field)base[indexin]; }
			set { base[indexin] = value; }
		}

        public string GetSerialization(ref XmlTextWriter myXmlTextWriter)
		{
			byte[] arrByte = null;

			MemoryStream arrMemStream = new MemoryStream();

			myXmlTextWriter.WriteStartElement("Fields");
			for(int i=0;i<this.Count;i++)
			{
				myXmlTextWriter.WriteStartElement("Field");
				this[i].GetSerialization(ref myXmlTextWriter);
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();

			arrByte = arrMemStream.ToArray();

			arrMemStream.Close();
			arrMemStream = null;

            return System.Text.Encoding.UTF8.GetString(arrByte);
		}

		public void LoadSerialization(string sXML)
		{
			XmlDocument myDoc = new XmlDocument();
			myDoc.LoadXml(sXML);

			XmlElement myNode = myDoc.DocumentElement;

			// Loading empties the list first, so it replaces the contents rather than appending,
			// unlike the answer and question lists.
			this.Clear();

			foreach(XmlNode node in myNode.ChildNodes)
			{
				Field field = new Field();
				field.LoadSerialization(node);
				((ArrayList)this).Add(field);
			}
            // ArrayList.Sort calls Field.CompareTo, so the fields end up ordered by DisplayName.
            // The sort is not stable, so fields with equal names may swap places.
            this.Sort();
		}
	}
}
