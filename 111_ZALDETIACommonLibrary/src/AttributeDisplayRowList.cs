/*
 * A list of AttributeDisplayRow objects with helpers that append an attribute record to every row
 * and convert the whole list to and from XML. Serialization writes each row's element, in list
 * order, inside an AttributeDisplayRowList element. forUnitConfigurationHistory is passed through
 * so every row uses the same form. Loading turns each child of the root into a new row appended to
 * the list.
 */
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    public class AttributeDisplayRowList : List<AttributeDisplayRow>
    {
        public void AddDisplayRecordToAllRows(string Name, string Value, AttributeDataType AttributeDataType)
        {
            ForEach(
                delegate(AttributeDisplayRow oADR)
                {
                    // Each row gets its own new record built from the same name, value and data
                    // type.
                    oADR.AddDisplayRecord(Name, Value, AttributeDataType);
                });
        }

        public void AddDisplayRecordToAllRows(AttributeDisplayRecord oRecord)
        {
            ForEach(delegate(AttributeDisplayRow oADR)
                    {
                        // The same record object is appended to every row, so it is shared rather
                        // than copied.
                        oADR.AddDisplayRecord(oRecord);
                    });
        }

        #region SERIALIZATION

        public string GetSerialization(bool forUnitConfigurationHistory)
        {
            var mem = new StringBuilder();
            var w = XmlWriter.Create(mem, XmlSettingHelper.GetSettings());

            GetSerialization(w, forUnitConfigurationHistory);

            w.Flush();
            w.Close();

            return mem.ToString();
        }

        public void GetSerialization(XmlWriter myXmlTextWriter, bool forUnitConfigurationHistory)
        {
            myXmlTextWriter.WriteStartElement("AttributeDisplayRowList");

            foreach (AttributeDisplayRow row in this)
            {
                row.GetSerialization(myXmlTextWriter, forUnitConfigurationHistory);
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
            // Each child node, whatever its type, becomes a row; the row loader ignores
            // non-element content, so a non-element child yields an empty row.
            foreach (XmlNode childNode in rootNode.ChildNodes)
            {
                var oADRow = new AttributeDisplayRow();
                oADRow.LoadSerialization(childNode);
                Add(oADRow);
            }
        }

        #endregion

    }
}
