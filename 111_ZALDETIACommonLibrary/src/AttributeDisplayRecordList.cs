/*
 * A list of AttributeDisplayRecord items that serializes as an AttributeDisplayRecordList element
 * wrapping each record's own element in list order. It loads by turning every child node of the
 * root into a new record. Loading appends to the list rather than replacing its contents.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class AttributeDisplayRecordList : List<AttributeDisplayRecord>
    {
        #region SERIALIZATION

        public string GetSerialization()
        {
            var mem = new StringBuilder();
            var w = XmlWriter.Create(mem, XmlSettingHelper.GetSettings());

            GetSerialization(w);

            w.Flush();
            w.Close();

            return mem.ToString();
        }


        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
			myXmlTextWriter.WriteStartElement("AttributeDisplayRecordList");

			foreach (AttributeDisplayRecord oAttDispRec in this)
			{
                oAttDispRec.GetSerialization(myXmlTextWriter);
			}

			myXmlTextWriter.WriteEndElement();
        }

        public void LoadSerialization(string sXML)
        {
            var xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(sXML);

            XmlNode root = xmlDoc.DocumentElement;
            LoadSerialization(root);
        }


        public void LoadSerialization(XmlNode rootNode)
        {
            // No node-type filter is applied here, so each child node must be a record element
            // carrying the children the record loader requires.
            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                var oADRecord = new AttributeDisplayRecord();
                oADRecord.LoadSerialization(childNode);
                Add(oADRecord);
            }
        }

        #endregion
    }
}
